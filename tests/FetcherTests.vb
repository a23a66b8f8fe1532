Imports System.Net
Imports System.Threading
Imports Captvty

Public Class FetcherTests

    <Fact>
    Public Sub ReturnsBodyOrStatusAndSendsHeaders()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim prefix As String = "http://127.0.0.1:" & port & "/"
        Dim seenHeader As String = Nothing
        Using listener As New HttpListener()
            listener.Prefixes.Add(prefix)
            listener.Start()
            Dim server As New Thread(Sub()
                                         Try
                                             Do
                                                 Dim context As HttpListenerContext = listener.GetContext()
                                                 If context.Request.Headers("X-Test") IsNot Nothing Then seenHeader = context.Request.Headers("X-Test")
                                                 Dim body As Byte() = Text.Encoding.UTF8.GetBytes("hello")
                                                 If context.Request.Url.AbsolutePath = "/missing" Then context.Response.StatusCode = 404
                                                 context.Response.OutputStream.Write(body, 0, body.Length)
                                                 context.Response.Close()
                                             Loop
                                         Catch ex As Exception
                                         End Try
                                     End Sub) With {.IsBackground = True}
            server.Start()

            Dim headers As New Dictionary(Of String, String) From {{"X-Test", "sent"}}
            Assert.Equal("hello", Functions.cgs(prefix & "page", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, headers, Nothing, False, 5000, False, False, Nothing, Nothing))
            Assert.Equal("sent", seenHeader)
            Assert.Equal("200", Functions.GetWebData(prefix & "page", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 5000, False, False, Nothing, Nothing))
            Assert.Equal("404", Functions.DownloadString(prefix & "missing", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 5000, False, False, Nothing, Nothing))
            Assert.Equal(String.Empty, Functions.GetSource(prefix & "missing", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 5000, False, False, Nothing, Nothing))
            listener.Stop()
        End Using
    End Sub

End Class
