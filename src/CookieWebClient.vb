Imports System.Net

''' <summary>
''' A WebClient that keeps cookies between its requests and can send a user agent and a ClientIP
''' header.
''' </summary>
Public NotInheritable Class CookieWebClient
    Inherits WebClient

    Private ReadOnly _cookies As CookieContainer
    Private ReadOnly _userAgent As String
    Private ReadOnly _ip As IPAddress

    Public Sub New()
        Me.New(New CookieContainer(), Nothing, Nothing)
    End Sub

    ''' <param name="ip">IP address to send the ClientIP header, or Nothing.</param>
    Public Sub New(ByVal ip As IPAddress)
        Me.New(New CookieContainer(), Nothing, ip)
    End Sub

    Public Sub New(ByVal cookies As CookieContainer, ByVal userAgent As String, ByVal ip As IPAddress)
        MyBase.New()
        _cookies = If(cookies, New CookieContainer())
        _userAgent = userAgent
        _ip = ip
    End Sub

    Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest
        Dim request As WebRequest = MyBase.GetWebRequest(address)
        Dim httpRequest As HttpWebRequest = TryCast(request, HttpWebRequest)
        If httpRequest IsNot Nothing Then
            httpRequest.CookieContainer = _cookies
            If Not String.IsNullOrEmpty(_userAgent) Then httpRequest.UserAgent = _userAgent
            If _ip IsNot Nothing Then httpRequest.Headers("ClientIP") = _ip.ToString()
        End If
        Return request
    End Function
End Class
