''' <summary>
''' An external tool or player run for one programme, with what the download list and the OSD
''' need to know about it.
''' </summary>
Public NotInheritable Class DumpProcess
    Inherits Process

    Private _streamProviderId As UInteger
    Private _title As String
    Private _outputFile As String
    Private _playerTitle As String
    Private _stopsByItself As Boolean
    Private _ownerForm As Form

    ''' <summary>
    ''' Error lines read from the tool's output.
    ''' </summary>
    Public Errors As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub acb(ByVal value As UInteger)
        _streamProviderId = value
    End Sub

    Public Sub SetStreamProviderId(ByVal value As UInteger)
        _streamProviderId = value
    End Sub

    Public Function acc() As String
        Return _title
    End Function

    Public Function GetTitle() As String
        Return _title
    End Function

    Public Sub acd(ByVal value As String)
        _title = value
    End Sub

    Public Sub SetTitle(ByVal value As String)
        _title = value
    End Sub

    Public Property Filename() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Public Function acm() As String
        Return _outputFile
    End Function

    Public Sub acn(ByVal value As String)
        _outputFile = value
    End Sub

    Public Sub SetOutputFile(ByVal value As String)
        _outputFile = value
    End Sub

    Public Property DestinationPath() As String
        Get
            Return _outputFile
        End Get
        Set(ByVal value As String)
            _outputFile = value
        End Set
    End Property

    ''' <summary>
    ''' True for a player, which the user closes himself; its window coming to the front closes the
    ''' OSD.
    ''' </summary>
    Public Sub SetDownloadState(ByVal value As Boolean)
        _stopsByItself = value
    End Sub

    Public Function acs() As Boolean
        Return _stopsByItself
    End Function

    Public Sub SetPlayerTitle(ByVal value As String)
        _playerTitle = value
    End Sub

    ''' <summary>
    ''' The process name of the player that shows the stream: the one set, else this process's own.
    ''' </summary>
    Public Function acu() As String
        If Not String.IsNullOrEmpty(_playerTitle) Then Return _playerTitle
        Return IO.Path.GetFileNameWithoutExtension(StartInfo.FileName.Trim(""""c))
    End Function

    ''' <summary>
    ''' The OSD shown for this process.
    ''' </summary>
    Public Sub SetOwnerForm(ByVal value As Form)
        _ownerForm = value
    End Sub
End Class
