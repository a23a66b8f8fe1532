''' <summary>
''' A link that opens its menu when clicked.
''' </summary>
Public Class HoverableLink
    Inherits LinkLabel
End Class
