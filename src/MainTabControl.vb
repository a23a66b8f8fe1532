''' <summary>
''' The main window's tab control.
''' </summary>
Public Class MainTabControl
    Inherits StyledTabControl
End Class
