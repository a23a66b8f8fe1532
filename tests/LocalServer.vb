Imports System.Net

''' <summary>
''' A web server on 127.0.0.1 for the tests: each path answers its bytes, any other a 404.
''' </summary>
Friend NotInheritable Class LocalServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()
    Public ReadOnly Files As New Dictionary(Of String, Byte())
    ''' <summary>
    ''' A path listed here is answered only once its event is set.
    ''' </summary>
    Public ReadOnly Gates As New Dictionary(Of String, Threading.ManualResetEvent)
    Public ReadOnly Address As String

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Address = "http://127.0.0.1:" & port & "/"
        _listener.Prefixes.Add(Address)
        _listener.Start()
        _listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Public Sub Add(path As String, content As String)
        Files(path) = System.Text.Encoding.UTF8.GetBytes(content)
    End Sub

    Private Sub Answer(result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = _listener.EndGetContext(result)
            _listener.BeginGetContext(AddressOf Answer, Nothing)
        Catch ex As Exception
            Return
        End Try
        Dim gate As Threading.ManualResetEvent = Nothing
        If Gates.TryGetValue(context.Request.Url.AbsolutePath.TrimStart("/"c), gate) Then gate.WaitOne()
        Dim body As Byte() = Nothing
        If Files.TryGetValue(context.Request.Url.AbsolutePath.TrimStart("/"c), body) Then
            context.Response.ContentLength64 = body.Length
            If context.Request.HttpMethod <> "HEAD" Then context.Response.OutputStream.Write(body, 0, body.Length)
        Else
            context.Response.StatusCode = 404
        End If
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
