Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports i = StringTable

Public NotInheritable Class LocalProxyServer

#Region " Fields "

    Private _port As Integer = &H5B9A
#End Region

#Region "Singleton"

    Private Shared ReadOnly Interceptor_Instance As New LocalProxyServer

#End Region

#Region " Static "
    ' Buffer size
    Private Shared ReadOnly BUF_SIZE As Integer = &H2000

    Private Shared ReadOnly HTTPVER As String = i.aug(-352580149)

    Private Shared ReadOnly DELIM As Char = " "c
    Private Shared ReadOnly COOKIE_SPLIT As New Regex(i.aug(-352580560))
#End Region

#Region " Not Inherited "
    Private listener As TcpListener
    Private _LISTENER_THREAD As System.Threading.Thread

    Private _IsListening As Boolean = False

    Private Shared dicListenedUrls As New Dictionary(Of String, WebRequest)
#End Region
    Public Function IsRunning() As Boolean
        Return _IsListening
    End Function

    Public Function GetPendingRequests() As Dictionary(Of String, WebRequest)
        Return dicListenedUrls
    End Function
#Region " Accessors "

    Public Function GetLoopbackAddress() As IPAddress
        Return IPAddress.Loopback
    End Function

    Public Function GetPort() As Integer
        Return _port
    End Function

    Public Sub SetPort(value As Integer)
        _port = value
    End Sub

#End Region

    Public Shared Function GetInstance() As LocalProxyServer
        Return Interceptor_Instance
    End Function

    ''' <summary>Start the server thread Method that defines the behavior of the server.</summary>
    Public Sub Start()
        If _IsListening Then
            Return
        End If

        listener = New TcpListener(System.Net.IPAddress.Loopback, 0)

        Try
            listener.Start()
            Me.SetPort(CType(listener.LocalEndpoint, Net.IPEndPoint).Port)

            _IsListening = True

            _LISTENER_THREAD = New System.Threading.Thread(AddressOf ListenerThreadMethod)
            _LISTENER_THREAD.Start(listener)
        Catch ex As SocketException
            Throw New SocketException(ex.ErrorCode)
        End Try
    End Sub

    ''' <summary>
    ''' Stop and clean the thread.
    ''' </summary>
    Public Sub [Stop]()
        'close the listerner/server
        listener.Stop()

        'close and clean the thread.
        _LISTENER_THREAD.Abort()
        _LISTENER_THREAD.Join()
        _LISTENER_THREAD.Join()
    End Sub


    '///////////////////////////////////////////////
    ' aggregated worker thread
    '///////////////////////////////////////////////

    ''' <summary>
    ''' The server listening in the current thread.
    ''' </summary>
    ''' <param name="listenerObj"></param>
    ''' <remarks></remarks>
    Private Shared Sub ListenerThreadMethod(listenerObj As Object)

        Dim list = DirectCast(listenerObj, TcpListener)

        Try
            While True
                Dim client As TcpClient = list.AcceptTcpClient()
                Do : Loop Until ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf HandleClientThread), client)
            End While
        Catch ex As ThreadAbortException
        Catch ex As SocketException
        End Try

    End Sub

    Private Shared Sub HandleClientThread(state As Object)
        Dim client As TcpClient = state

        Try
            ' read data from the client and post a response
            interceptIncomingFiles(client)
        Catch ex As Exception
            Return
        Finally
            client.Close()
        End Try
    End Sub

    Private Shared Sub interceptIncomingFiles(client As TcpClient)
        Dim input As Stream = client.GetStream()

        Dim output As Stream = input
        Dim sslStream As SslStream = Nothing

        Dim reader As New StreamReader(input)

        Try

            'get the first line of input to determine the type of request
            Dim line As String = reader.ReadLine()

            'requests must have at least a request line
            If String.IsNullOrEmpty(line) Then
                reader.Close()
                input.Close()
                Return
            End If

            Dim requestInfo As String() = line.Split(DELIM)

            Dim method As String = requestInfo(0)
            Dim uristr As String = requestInfo(1)
            Dim requestVersion As New Version(1, 1)

            If method.ToUpper() = i.aug(-352580573) Then
                Return
            End If

            If uristr.Contains(i.aug(-352580563)) Then
                uristr = uristr.Replace(Uri.UriSchemeHttp & Uri.SchemeDelimiter, Uri.UriSchemeHttps & Uri.SchemeDelimiter)
                uristr = uristr.Replace(i.aug(-352580563), Nothing)
            End If

            If uristr.Contains(i.aug(-352580584)) Then
                Return
            End If

            If uristr.Contains(i.aug(-352580599)) Then
                Return
            End If
            If uristr.Contains(i.aug(-352580505)) AndAlso uristr.Contains(i.aug(-352580518)) Then
                Watch.elq()
                Return
            End If

            Dim proxyRequest As HttpWebRequest = DirectCast(HttpWebRequest.Create(uristr), HttpWebRequest)
            proxyRequest.Method = method
            proxyRequest.ProtocolVersion = requestVersion
            WriteRequest(reader, proxyRequest)
            proxyRequest.KeepAlive = False
            proxyRequest.AllowAutoRedirect = False
            proxyRequest.AutomaticDecompression = DecompressionMethods.None
            proxyRequest.Timeout = 30000

            Dim proxyResponse As HttpWebResponse = Nothing

            Try
                proxyResponse = DirectCast(proxyRequest.GetResponse(), HttpWebResponse)
            Catch e As WebException
                proxyResponse = TryCast(e.Response, HttpWebResponse)
            End Try

            If proxyResponse IsNot Nothing Then
                Dim returnHeaders As List(Of Tuple(Of String, String)) = WriteResponseHeaders(proxyResponse)

                Dim writer As New StreamWriter(output)

                Dim responseStream As Stream = proxyResponse.GetResponseStream()

                Dim localPath As String = Nothing
                Dim unZipped As Boolean = proxyResponse.ContentEncoding = i.aug(-352580533)

                Try

                    Try
                        WriteProxyResponseLine(proxyResponse.StatusCode, proxyResponse.StatusDescription, writer)
                        WriteResponseHeaders(writer, returnHeaders)
                        responseStream.CopyTo(output)
                        responseStream.Close()

                        output.Flush()

                    Catch
                    End Try

                Finally

                    responseStream.Close()
                    proxyResponse.Close()
                    writer.Close()
                End Try
            End If
        Catch
        Finally
            reader.Close()
            input.Close()
            If sslStream IsNot Nothing Then
                sslStream.Close()
            End If
            output.Close()
        End Try
    End Sub

#Region "Writer"

    REM //////////////// Writer ///////////////////////

    Private Shared Function WriteResponseHeaders(response As HttpWebResponse) As List(Of Tuple(Of String, String))
        Dim setCookieHeader As String = Nothing
        Dim setCookieHeaderName As String = Nothing

        Dim headers As New List(Of Tuple(Of String, String))()

        For Each header As String In response.Headers.Keys
            If header.ToLower() = i.aug(-352580426) Then
                setCookieHeaderName = header
                setCookieHeader = response.Headers(header)
            ElseIf Not Regex.IsMatch(header.ToLower(), i.aug(-352580441)) Then
                headers.Add(New Tuple(Of String, String)(header, response.Headers(header)))
            End If
        Next

        If Not String.IsNullOrWhiteSpace(setCookieHeader) Then
            response.Headers.Remove(setCookieHeaderName)
            Dim cookieStrings As String() = COOKIE_SPLIT.Split(setCookieHeader)

            For Each s As String In cookieStrings
                headers.Add(New Tuple(Of String, String)(i.aug(-352580364), s))
            Next
        End If
        headers.Add(New Tuple(Of String, String)(i.aug(-352580379), i.aug(-352580393)))
        headers.Add(New Tuple(Of String, String)(i.aug(-352580388), i.aug(-352579792)))

        Return headers
    End Function

    Private Shared Sub WriteProxyResponseLine(code As HttpStatusCode, description As String, writer As StreamWriter)
        Dim response As String = String.Format(i.aug(-352579805), CInt(code), description)
        writer.WriteLine(response)
    End Sub

    Private Shared Sub WriteResponseHeaders(writer As StreamWriter, headers As List(Of Tuple(Of String, String)), Optional contentLength As Integer = -1)
        If headers IsNot Nothing Then

            For Each pair As Tuple(Of String, String) In headers
                If pair.Item1.ToLower() = i.aug(-352579814) AndAlso contentLength > -1 Then
                    Continue For
                End If

                If pair.Item1.ToLower() = i.aug(-352579827) AndAlso contentLength > -1 Then
                    writer.WriteLine(String.Format(i.aug(-352579738), contentLength))
                ElseIf pair.Item1.ToLower() <> i.aug(-352579748) Then
                    writer.WriteLine(String.Format(i.aug(-352579765), pair.Item1, pair.Item2))
                End If
            Next
        End If

        writer.WriteLine()
        writer.Flush()
    End Sub


#End Region

#Region "Reader"

    REM //////////////// Reader ///////////////////////

    Private Shared Function WriteRequest(reader As StreamReader, request As HttpWebRequest) As Integer
        Dim line As String
        Dim returnValue As Integer = 0

        Do
            line = reader.ReadLine()
            Dim fields As String() = Regex.Split(line, HTTPVER)
            Select Case fields(0).ToLower()
                Case i.aug(-352579654)
                    request.Host = fields(1)
                Case i.aug(-352579679)
                    request.UserAgent = fields(1)
                Case i.aug(-352579690)
                    request.Accept = fields(1)
                Case i.aug(-352579709)
                    request.Referer = fields(1)
                Case i.aug(-352579699)
                    request.Headers(i.aug(-352579978)) = fields(1)
                Case i.aug(-352579827)
                    Integer.TryParse(fields(1), returnValue)
                Case i.aug(-352580041)
                    request.ContentType = fields(1)
                Case i.aug(-352579586), i.aug(-352579631), i.aug(-352579642), i.aug(-352580054), i.aug(-352580094)
                    Continue Do
                Case Else
                    Try
                        request.Headers.Add(fields(0), fields(1))
                    Catch
                    End Try
            End Select

        Loop While Not String.IsNullOrWhiteSpace(line)

        request.Headers.Add(i.aug(-352580388), i.aug(-352579792))

        Return returnValue

    End Function


#End Region

End Class
