''' <summary>
''' A test that opens the program's window. The program's parts reach the window through its
''' default instance (AppHost), which they make when the test opened a window of its own: it is
''' disposed at the test's end, so that no later test finds it, in whatever state it was left.
''' </summary>
Public MustInherit Class WindowTest
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Captvty.My.MyProject.Forms.Main = Nothing
    End Sub
End Class
