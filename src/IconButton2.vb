''' <summary>
''' Represents a <see cref="Button"/> for use in the aside pane.
''' </summary>
Public NotInheritable Class IconButton2
	Inherits Button

	''' <summary>
	''' Initializes a new instance of <see cref="IconButton2"/> with the default text, image, and padding.
	''' </summary>
	Public Sub New()
		UseVisualStyleBackColor = True
		Text = "Navigation Pane"
		Image = ImageResources.eee()
		AutoSize = True
		TextImageRelation = TextImageRelation.ImageBeforeText
		' Adds 5 pixels to the left padding and keeps the other three sides.
		Padding = New Padding(Padding.Left + 5, Padding.Top, Padding.Right, Padding.Bottom)
	End Sub
End Class
