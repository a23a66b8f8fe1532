Imports System.Reflection

Friend NotInheritable Class DoubleBuffering
    ''' <summary>
    ''' Turns on double buffering, which a themed list view needs to repaint without flicker.
    ''' </summary>
    Public Shared Sub Enable(control As Control)
        GetType(Control).GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(control, True, Nothing)
    End Sub
End Class
