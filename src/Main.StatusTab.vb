Imports System.ComponentModel

''' <summary>
''' The status and About tabs: what the start-up checks find, one row each.
''' </summary>
Partial Public Class Main

    ''' <summary>
    ''' Shows a check's result in its row of the status tab, adding the row the first time.
    ''' </summary>
    Private Sub SetStatus(check As String, result As String)
        ' A check may end after the window has closed.
        If IsDisposed Then Return
        For index As Integer = 0 To statusGridView.Rows.Count - 1
            If CStr(statusGridView.Rows(index).Cells(0).Value) = check Then
                statusGridView.Rows(index).Cells(1).Value = result
                Return
            End If
        Next
        statusGridView.Rows.Add(check, result)
    End Sub

    ''' <summary>
    ''' The result of a check: its text, or why it failed.
    ''' </summary>
    Private Shared Function Outcome(e As RunWorkerCompletedEventArgs) As String
        If e.Error IsNot Nothing Then Return "Failed: " & e.Error.Message
        Return If(String.IsNullOrEmpty(CStr(e.Result)), "No answer", CStr(e.Result))
    End Function

    ''' <summary>
    ''' The latest version, as the program's site gives it.
    ''' </summary>
    Private Sub checkVersionWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles checkVersionWorker.DoWork
        e.Result = Functions.GetWebData(AppConfig.ServerName, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 15000, False, False, Nothing, AppConfig.ServerAddress).Trim()
    End Sub

    Private Sub checkVersionWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles checkVersionWorker.RunWorkerCompleted
        Dim latest As Version = Nothing
        If e.Error Is Nothing AndAlso Version.TryParse(CStr(e.Result), latest) AndAlso latest > New Version(Application.ProductVersion) Then
            lblVersion.Text = Application.ProductVersion & " (" & latest.ToString() & " is out)"
            SetStatus("Version", latest.ToString() & " is out")
        Else
            lblVersion.Text = Application.ProductVersion
            SetStatus("Version", If(latest IsNot Nothing, Application.ProductVersion & " is the latest", Outcome(e)))
        End If
    End Sub

    ''' <summary>
    ''' The address this computer is seen under, as the program's site answers it.
    ''' </summary>
    Private Sub ipLookupWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles ipLookupWorker.DoWork
        Dim uri As New Uri(AppConfig.ServerName)
        e.Result = Net.Dns.GetHostAddresses(uri.Host).First().ToString()
    End Sub

    Private Sub ipLookupWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ipLookupWorker.RunWorkerCompleted
        SetStatus("Program's site", Outcome(e))
    End Sub

    ''' <summary>
    ''' Whether the RTMP port opens to the program's site.
    ''' </summary>
    Private Sub tcp1935CheckWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles tcp1935CheckWorker.DoWork
        Using client As New Net.Sockets.TcpClient()
            client.Connect(New Uri(AppConfig.ServerName).Host, AppConfig.RtmpPort)
        End Using
        e.Result = "Open"
    End Sub

    Private Sub tcp1935CheckWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles tcp1935CheckWorker.RunWorkerCompleted
        SetStatus("Port " & AppConfig.RtmpPort, Outcome(e))
    End Sub

    ''' <summary>
    ''' Whether the program's site answers through the proxy chosen in the options.
    ''' </summary>
    Private Sub proxyCheckWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles proxyCheckWorker.DoWork
        Dim status As String = Functions.GetWebData(AppConfig.ServerName, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 15000, False, False, Nothing, AppConfig.ServerAddress)
        e.Result = If(status = "200", "Works", status)
    End Sub

    Private Sub proxyCheckWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles proxyCheckWorker.RunWorkerCompleted
        SetStatus("Proxy", Outcome(e))
    End Sub

    Private Sub linkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLabel1.LinkClicked
        Functions.ejn(AppConfig.ServerName)
    End Sub

End Class
