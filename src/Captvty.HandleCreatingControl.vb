''' <summary>
''' Sealed ListViewBase subclass whose CreateHandle override just calls the base version.
''' </summary>
Public NotInheritable Class HandleCreatingControl
    Inherits ListViewBase

    Public Sub New()
    End Sub

    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
    End Sub
End Class
