Imports System.Net
Imports System.Threading

''' <summary>
''' Records a channel's live stream between two times with the stream dump tool
''' (AppConfig.StoreFolderPath1), into the downloads folder; the times come from
''' RecordingScheduleForm, and the recording shows as a row of the recordings tab.
''' </summary>
Friend NotInheritable Class ScheduledRecorder

    Public Enum SourceType
        Direct
    End Enum

    ''' <summary>
    ''' Recordings waiting or running; a timer nothing refers to would be collected.
    ''' </summary>
    Private Shared ReadOnly _active As New List(Of ScheduledRecorder)

    Private ReadOnly _source As StreamSource
    Private _timer As Timer
    Private _process As Process
    Private _outputFile As String
    Private _recordEnd As Date
    Private ReadOnly _channel As AppData.Channel
    Private _state As Label

    ''' <summary>
    ''' A provider set for all channels: the first "name,address" entry of its ";"-list.
    ''' </summary>
    Public Sub New(provider As String, customCommand As Boolean, channel As AppData.Channel)
        Me.New(New StreamSource(provider.Split(";"c)(0).Split(","c).Last()), channel)
        _source.SetCustomCommandEnabled(customCommand)
    End Sub

    Public Sub New(source As StreamSource, channel As AppData.Channel)
        _source = source
        _channel = channel
    End Sub

    ''' <summary>
    ''' A stream address given directly; the address of the provider's server is resolved by the caller.
    ''' </summary>
    Public Sub New(address As String, type As SourceType, channel As AppData.Channel, providerAddress As IPAddress, customCommand As Boolean)
        Me.New(New StreamSource(address), channel)
        _source.SetIsTarget(type = SourceType.Direct)
        _source.SetCustomCommandEnabled(customCommand)
    End Sub

    ''' <summary>
    ''' Asks for the times (no begin means now) and, when confirmed, records from the padded begin
    ''' to the padded end.
    ''' </summary>
    Public Sub Schedule(title As String, beginTime As Date?, endTime As Date)
        Dim recordStart As Date
        Using form As New RecordingScheduleForm(title, beginTime, endTime)
            If form.ShowDialog() <> DialogResult.OK Then Return
            recordStart = form.ComputeRecordStart().Value
            _recordEnd = form.ComputeRecordEnd().Value
        End Using
        Dim fileName As String = String.Join("_", title.Split(IO.Path.GetInvalidFileNameChars()))
        _outputFile = IO.Path.Combine(AppConfig.AppVersion, fileName & "." & recordStart.ToString("yyyyMMdd-HHmm") & ".ts")
        SyncLock _active
            _active.Add(Me)
        End SyncLock
        _state = AppHost.GetMainForm().AddRecordingRow(If(_channel = AppData.Channel.Custom, Nothing, AppData.ChannelLabels(CInt(_channel) - 1)), title, recordStart, _recordEnd)
        ' Armed after the field is set, since a begin already passed ticks at once.
        _timer = New Timer(AddressOf OnTimer, Nothing, Timeout.Infinite, Timeout.Infinite)
        _timer.Change(DueTime(recordStart), Timeout.Infinite)
    End Sub

    Private Shared Function DueTime(time As Date) As Long
        Return CLng(Math.Max(0, (time - Now).TotalMilliseconds))
    End Function

    ''' <summary>
    ''' The first tick starts the tool and sets the timer to the end; the second stops it.
    ''' </summary>
    Private Sub OnTimer(state As Object)
        If _process Is Nothing Then
            Try
                _process = Process.Start(New ProcessStartInfo(AppConfig.StoreFolderPath1, "-url """ & _source.GetAddress() & """ -o """ & _outputFile & """") With {.UseShellExecute = False, .CreateNoWindow = True})
            Catch ex As ComponentModel.Win32Exception
                ShowState("Failed")
                Finish()
                Return
            End Try
            ShowState("Recording")
            _timer.Change(DueTime(_recordEnd), Timeout.Infinite)
        Else
            If Not _process.HasExited Then _process.Kill()
            ShowState("Done")
            Finish()
        End If
    End Sub

    Private Sub ShowState(text As String)
        _state.BeginInvoke(New SimpleCallback(Sub() _state.Text = text))
    End Sub

    Private Sub Finish()
        _timer.Dispose()
        SyncLock _active
            _active.Remove(Me)
        End SyncLock
    End Sub

End Class
