''' <summary>
''' A link of the main window's toolbars that runs an action.
''' </summary>
Public Class ActionLinkLabel
    Inherits LinkLabel
End Class
