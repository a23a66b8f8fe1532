''' <summary>
''' Keeps one shared WebProxy and one mode, and applies the mode process-wide through
''' WebRequest.DefaultWebProxy in SetProxyMode. SetProxy must come before UseCustomProxy: the proxy
''' reference is copied into DefaultWebProxy only when the mode is set, so a later SetProxy does not
''' reach DefaultWebProxy. The remaining functions build display text from the stored proxy and
''' mode.
''' </summary>
Public NotInheritable Class ProxySettings
    Private Shared proxy As Net.WebProxy
    Private Shared mode As ProxyMode

    ''' <summary>
    ''' Returns Nothing instead of throwing when no proxy is set, when it has no credentials, or
    ''' when they aren't a NetworkCredential; the password getter below works the same way.
    ''' </summary>
    Public Shared Function GetUserName() As String
        Try
            Return (CType(ProxySettings.proxy.Credentials, Net.NetworkCredential)).UserName
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function GetPassword() As String
        Try
            Return (CType(ProxySettings.proxy.Credentials, Net.NetworkCredential)).Password
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#Region "Proxy Methods"

    Public Shared Function GetProxy() As Net.WebProxy
        Return ProxySettings.proxy
    End Function

    Public Shared Sub SetProxy(value As Net.WebProxy)
        ProxySettings.proxy = value
    End Sub

    ''' <summary>
    ''' Unlike the credential getters, this throws if no proxy or address is set; the host and port
    ''' are joined by a table separator.
    ''' </summary>
    Public Shared Function GetProxyAddress() As String
        Return ProxySettings.proxy.Address.Host & StringTable.aug(-352567664) & ProxySettings.proxy.Address.Port
    End Function

    ''' <summary>
    ''' Depends only on a non-empty user name; an empty password still counts as having credentials.
    ''' </summary>
    Private Shared Function HasCredentials() As Boolean
        Return Not String.IsNullOrEmpty(ProxySettings.GetUserName())
    End Function

    Public Shared Function GetCredentials() As String
        Return ProxySettings.GetUserName() & StringTable.aug(-352567664) & ProxySettings.GetPassword()
    End Function

    Public Shared Function GetProxyDescription() As String
        ' Nothing unless the mode is On; otherwise a prefix and the address, followed by the
        ' credentials part only when a user name exists, because concatenating Nothing adds no
        ' text.
        Return If(IsCustomProxy(), StringTable.aug(-352578440) & ProxySettings.GetProxyAddress() & If(HasCredentials(), StringTable.aug(-352578586) & ProxySettings.GetCredentials(), Nothing), Nothing)
    End Function

    Public Shared Function GetProxyDisplayName() As String
        ' Off gives Nothing, On gives a prefix plus the host, and Case Else covers Null, since
        ' SetProxyMode keeps the mode within 0 to 2.
        Select Case ProxySettings.GetProxyMode()
            Case ProxyMode.Off
                Return Nothing
            Case ProxyMode.On
                Return StringTable.aug(-352578579) & ProxySettings.proxy.Address.Host
            Case Else
                Return StringTable.aug(-352578594)
        End Select
    End Function

#End Region

#Region "Proxy Types"

    Public Shared Function GetProxyMode() As ProxyMode
        Return ProxySettings.mode
    End Function

    Private Shared Function IsCustomProxy() As Boolean
        Return ProxySettings.mode = ProxyMode.[On]
    End Function

    Public Shared Sub UseCustomProxy()
        ProxySettings.SetProxyMode(ProxyMode.[On])
    End Sub

    Public Shared Sub UseDirectConnection()
        ProxySettings.SetProxyMode(ProxyMode.Null)
    End Sub

    Public Shared Sub UseSystemProxy()
        ProxySettings.SetProxyMode(ProxyMode.Off)
    End Sub

    Public Shared Sub SetProxyMode(newMode As ProxyMode)
        ' Out-of-range values, e.g. 5 or -1, fall back to Off.
        If newMode < ProxyMode.Off Or newMode > ProxyMode.Null Then newMode = ProxyMode.Off

        ProxySettings.mode = newMode

        Select Case ProxySettings.mode
            Case ProxyMode.Off
                ' Off uses the system proxy; Null below sets Nothing, so requests bypass any
                ' proxy.
                Net.WebRequest.DefaultWebProxy = Net.WebRequest.GetSystemWebProxy
            Case ProxyMode.[On]
                Net.WebRequest.DefaultWebProxy = ProxySettings.proxy
            Case ProxyMode.Null
                Net.WebRequest.DefaultWebProxy = Nothing
        End Select
    End Sub

    Public Enum ProxyMode
        [Off] = 0
        [On] = 1
        [Null] = 2
        ' The names the Options dialog uses.
        System = [Off]
        ''' <summary>
        ''' Aliases share values (System = 0, HTTP = 1, None = 2), so a Select Case on either name
        ''' reaches the same branch.
        ''' </summary>
        HTTP = [On]
        None = [Null]
    End Enum

#End Region

    ''' <summary>
    ''' Follows the same mapping as SetProxyMode but fetches the system proxy again on each call
    ''' instead of returning DefaultWebProxy.
    ''' </summary>
    Public Shared Function GetActiveProxy() As Net.IWebProxy
        Select Case ProxySettings.mode
            Case ProxyMode.Off
                Return Net.WebRequest.GetSystemWebProxy
            Case ProxyMode.[On]
                Return ProxySettings.proxy
            Case Else
                Return Nothing
        End Select
    End Function
End Class
