' Hosts a web browser that opens a source URL when the control loads, after first applying
' process-wide WinINet and URLMon settings through P/Invoke on NT platforms. Two timers end the
' control's life by disposing it. One fires as soon as the local proxy reports a pending request
' under the control's media key; the other fires unconditionally.
Imports System.Runtime.InteropServices

Public NotInheritable Class BrowserMediaControl
    Inherits UserControl

#Region "Shared"
#Region "Functions"
    ''' <summary>
    ''' Called with a null handle, so the option is set for the process rather than for one session.
    ''' The buffer is passed by reference, so native code receives its address.
    ''' </summary>
    <DllImport("wininet.dll")> _
    Private Shared Function InternetSetOption(ByVal hInternet As IntPtr, ByVal dwOption As Integer, ByRef lpBuffer As InternetOptionBuffer, ByVal lpdwBufferLength As Integer) As Boolean
    End Function
    <DllImport("urlmon.dll")> _
    Private Shared Function CoInternetSetFeatureEnabled( _
                                                ByVal FeatureEntry As Integer, _
                                                <MarshalAs(UnmanagedType.U4)> _
                                                ByVal dwFlags As Integer, _
                                                ByVal fEnable As Boolean _
                                                ) As <MarshalAs(UnmanagedType.Error)> Integer
    End Function
#End Region
#End Region

#Region "Instance"
#Region "Types"
    ''' <summary>
    ''' Two 32-bit fields in sequence, so Marshal.SizeOf reports 8 bytes; DisableCaching leaves
    ''' Length at zero.
    ''' </summary>
    Public Structure InternetOptionBuffer
        Public Version As Integer
        Public Length As Integer
    End Structure
#End Region

#Region "Members"
#Region "Fields"
    Private _url As String
    Private _name As String
#End Region

#Region "Properties"
    Public Property SourceUrl() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
        End Set
    End Property

    Public Property MediaKey() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
#End Region

#Region "Methods"
#Region "Constructors"
    Public Sub New(ByVal p_url As String, ByVal p_name As String)
        _url = p_url
        _name = p_name

        ' Runs before InitializeComponent, so both settings are in place before the designer
        ' builds the browser. On non-NT platforms both calls are skipped.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            DisableCaching()
            CoInternetSetFeatureEnabled(21, 2, True)
        End If
        InitializeComponent()
    End Sub
#End Region

#Region "Functions"
#Region "Boolean"
    Private Function DisableCaching() As Boolean
        Dim perconn As New InternetOptionBuffer()
        perconn.Version = 1
        Return InternetSetOption(IntPtr.Zero, 50, perconn, Marshal.SizeOf(perconn))
    End Function
#End Region
#End Region
#End Region
#End Region
#End Region

    ''' <summary>
    ''' Navigates once, using the URL held at load time; changing SourceUrl afterwards does not
    ''' navigate again.
    ''' </summary>
    Private Sub WebMedia_Load(sender As Object, e As EventArgs) Handles Me.Load
        Browser.Navigate(_url)
    End Sub

    ''' <summary>
    ''' Polls the proxy singleton on each tick, and the control disposes itself once a pending
    ''' request is keyed by MediaKey.
    ''' </summary>
    Private Sub MediaCheckTimer_Tick(sender As Object, e As EventArgs) Handles MediaCheckTimer.Tick
        If LocalProxyServer.GetInstance().GetPendingRequests().ContainsKey(_name) Then Dispose(True)
    End Sub
    ''' <summary>
    ''' Disposes unconditionally, which bounds the control's lifetime when no matching request ever
    ''' appears.
    ''' </summary>
    Private Sub DestroyTimer_Tick(sender As Object, e As EventArgs) Handles DestroyTimer.Tick
        Dispose(True)
    End Sub
End Class
