Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' One guide entry. It parses a broadcast from JSON, draws its start time and title, and shows
''' details on click. It also starts or schedules a recording through its panel's channel button.
''' </summary>
Public NotInheritable Class ProgramButton
    Inherits ProgramButtonBase

    ''' <summary>
    ''' Set only for the Secondary source; used as the id in the details request URL.
    ''' </summary>
    Private _idString As String
    ''' <summary>
    ''' Start time in seconds since 1970, also sent as the id in the Primary details request.
    ''' </summary>
    Private _id As Integer
    Private _titleString As String
    Private _fromOffset As DateTimeOffset
    Private _lenTimeSpan As TimeSpan
    Private _titleText As String
    Private _toOffset As DateTimeOffset
    Private _parentPanel As ProgramGuidePanel
    Private _controlHeight As Integer
    Private _fullString As String
    ''' <summary>
    ''' Measured size of _fullString, set in OnHandleCreated and reused by OnPaint as the text
    ''' rectangle.
    ''' </summary>
    Private _titleStringSize As SizeF

    Public Sub New(json As JObject, parentPanel As ProgramGuidePanel)
        BarImage = ImageResources.GetBarImage()
        ' _controlHeight is the bar image width plus a scaled 6 px; ComputeTextWidth subtracts it
        ' to leave room for the image.
        _controlHeight = BarImage.Width + Captvty.Functions.ScaleSize(6)
        [ReadOnly] = False
        _parentPanel = parentPanel

        'parse data

        Select Case _parentPanel.GetChannelButton().GetSource()
            Case ProgramGuidePanel.GuideSource.Primary
                ' Primary entries give the length in minutes, so 90 gives one and a half hours.
                _id = json.Value(Of Integer)(StringTable.GetString(-352573230))
                _titleText = CStr(json(StringTable.GetString(-352573246)))
                _lenTimeSpan = TimeSpan.FromMinutes(json.Value(Of Integer)(StringTable.GetString(-352573234)))
            Case ProgramGuidePanel.GuideSource.Secondary
                _id = json.Value(Of Integer)(StringTable.GetString(-352572614))
                _titleText = CStr(json(StringTable.GetString(-352572634))(StringTable.GetString(-352572656)))
                ' Secondary entries carry an end time on the same seconds scale as the start, so
                ' the length is the difference: end 7200 with start 3600 gives one hour.
                _lenTimeSpan = TimeSpan.FromSeconds(json.Value(Of Integer)(StringTable.GetString(-352572644)) - _id)
                _idString = CStr(json(StringTable.GetString(-352572634))(StringTable.GetString(-352572662)))
        End Select

        'setup datetime

        Dim cal = New DateTime(1970, 1, 1).AddSeconds(_id)
        ' The start is a Unix timestamp: _id 3600 is 01:00 UTC on the epoch day. It is then
        ' converted to the server time zone and paired with that zone's offset.
        _fromOffset = New DateTimeOffset(TimeZoneInfo.ConvertTimeFromUtc(cal, AppConfig.ServerTimeZone), AppConfig.ServerTimeZone.GetUtcOffset(cal))

        'create string

        Dim dummy = CType(Captvty.Functions.FormatDate(_fromOffset.DateTime, True), Char())
        ' Only the first character of the formatted date is upper-cased, which needs FormatDate to
        ' return at least one character.
        dummy(0) = [Char].ToUpper(dummy(0))
        _titleString = New String(dummy)
        ' The end is computed only here. SetStartTime and SetDuration don't update it, so
        ' GetEndTime, HasEnded and IsOnAir keep using this value.
        _toOffset = _fromOffset.Add(_lenTimeSpan)

        'set visual style based upon date

        IsPast = HasEnded()
        ' The past and on-air states and their colours are set once at construction and don't
        ' change as time passes.
        If IsOnAir() Then
            ForeColor = Color.FromArgb(255, 0, 103, 176)
            BackColor = Color.FromArgb(255, 224, 243, 251)
        End If

        ' The initial label uses the server-zone wall time; UpdateText can switch it to local
        ' time.
        _fullString = _fromOffset.DateTime.ToShortTimeString() & StringTable.GetString(-352572549) & _titleText

        'set rest of the stuff
        Margin = New Padding(0)
        Dock = DockStyle.Top
        FlatStyle = FlatStyle.Flat
        FlatAppearance.BorderSize = 0
    End Sub

    Public Function ComputeWidth() As Integer
        ' Display area width less two 10 px margins, both 3D borders and the vertical scroll bar.
        ' With a 500 px area, 2 px borders and a 17 px scroll bar this gives 459.
        Return AppHost.GetMainForm().GetGuidePage().GetDisplayAreaWidth() - 10 - SystemInformation.Border3DSize.Width - SystemInformation.Border3DSize.Width - 10 - SystemInformation.VerticalScrollBarWidth
    End Function

    Public Function ComputeTextWidth() As Integer
        ' Leaves room for the bar image, then adjusts by -6 with visual styles or +2 without. From
        ' 459, with _controlHeight 30 and styles on, the result is 423.
        Return ComputeWidth() - _controlHeight + If(AppConfig.StartupState.UsesVisualStyles(), -6, 2)
    End Function

    Public Function GetStartTime() As DateTimeOffset
        Return _fromOffset
    End Function

    Public Sub SetStartTime(value As DateTimeOffset)
        _fromOffset = value
    End Sub

    Public Function GetDuration() As TimeSpan
        Return _lenTimeSpan
    End Function

    Public Sub SetDuration(value As TimeSpan)
        _lenTimeSpan = value
    End Sub

    Public Function GetTitle() As String
        Return _titleText
    End Function

    Public Sub SetTitle(value As String)
        _titleText = value
    End Sub

    Public Function HasEnded() As Boolean
        ' The end must be strictly before now, so at the exact end instant neither HasEnded nor
        ' IsOnAir is true.
        Return DateTime.Compare(_toOffset.UtcDateTime, DateTime.UtcNow) < 0
    End Function

    Public Function IsOnAir() As Boolean
        ' Half-open interval start <= now < end, compared in UTC so zone offsets cancel out.
        Return DateTime.Compare(_fromOffset.UtcDateTime, DateTime.UtcNow) <= 0 AndAlso DateTime.Compare(DateTime.UtcNow, _toOffset.UtcDateTime) < 0
    End Function

    Public Function GetEndTime() As DateTimeOffset
        Return _toOffset
    End Function

    Public Function GetChannelPanel() As ProgramGuidePanel
        Return _parentPanel
    End Function

    Protected Overrides Sub OnHandleCreated(e As EventArgs)

        'measure text & set height

        Using g = CreateGraphics()
            ' CreateGraphics needs a handle, so the height is fixed here once, wrapping at
            ' ComputeTextWidth. Later UpdateText calls don't re-measure.
            _titleStringSize = TextRenderer.MeasureText(g, _fullString, Font, New Size(ComputeTextWidth(), 0), TextFormatFlags.ExternalLeading Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.WordEllipsis)
        End Using

        ' Height is the measured text height plus a scaled 6 px and both 3D border heights.
        Height = CInt(SystemInformation.Border3DSize.Height + Captvty.Functions.ScaleSize(6) + _titleStringSize.Height + SystemInformation.Border3DSize.Height)

        MyBase.OnHandleCreated(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Uses the same flags as the measurement so the wrapped text fits the measured rectangle,
        ' offset 2 px right and 4 px down.
        TextRenderer.DrawText(e.Graphics, _fullString, Font, New Rectangle(ClientRectangle.X + 2, ClientRectangle.Y + 4, CInt(_titleStringSize.Width), CInt(_titleStringSize.Height)), ForeColor, TextFormatFlags.ExternalLeading Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.WordEllipsis)
    End Sub

    Public Sub UpdateText(ByVal isLocal As Boolean)
        If isLocal Then
            ' The local branch shows the offset converted to the machine's zone; the other keeps
            ' the server-zone wall time.
            Text = _fromOffset.LocalDateTime.ToShortTimeString() & StringTable.GetString(-352572549) & _titleText
        Else
            Text = _fromOffset.DateTime.ToShortTimeString() & StringTable.GetString(-352572549) & _titleText
        End If
        ' Keeps _fullString in step with Text, because OnPaint draws _fullString rather than Text.
        _fullString = Text
    End Sub

    Protected Overrides Sub OnMouseDown(mevent As MouseEventArgs)
        IsPressed = True
        ' A press inside _posChangeControl goes straight to TimerExec and skips the base
        ' mouse-down. The stored dock style tells OnClick which region was pressed.
        If _posChangeControl.Contains(mevent.Location) Then
            _changeDockStyle = DockStyle.Right
            TimerExec()
            Return
        End If
        _changeDockStyle = DockStyle.Left
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        IsPressed = False
        ' Right leads to the recording path; any other value opens the details view.
        If _changeDockStyle = DockStyle.Right Then
            TimerExec()
        Else
            MyBase.OnClick(e)
            ShowDetails()
        End If
        ' Repaints so the cleared pressed state is shown.
        Invalidate()
    End Sub

    ''' <summary>
    ''' Fetches full details for this entry and fills the guide page's shared preview controls. If
    ''' the broadcast hasn't ended, it then puts a record button in the preview area.
    ''' </summary>
    Private Sub ShowDetails()

        'fill rest of information

        Dim request As HttpWebRequest = Nothing

        Select Case _parentPanel.GetChannelButton().GetSource()
            Case ProgramGuidePanel.GuideSource.Primary
                ' Primary details are addressed by the start timestamp and the panel's numeric
                ' channel id; Secondary details by the string id.
                request = DirectCast(HttpWebRequest.Create(String.Format(StringTable.GetString(-352572573), _id, GetChannelPanel().GetChannelId())), HttpWebRequest)
                Exit Select
            Case ProgramGuidePanel.GuideSource.Secondary
                request = DirectCast(HttpWebRequest.Create(String.Format(StringTable.GetString(-352572536), _idString)), HttpWebRequest)
                Exit Select
        End Select

        request.UserAgent = StringTable.GetString(-352568488)
        request.CachePolicy = New Cache.HttpRequestCachePolicy(Cache.HttpRequestCacheLevel.BypassCache)
        request.KeepAlive = False
        ' This request is read synchronously on the click path, so the 5 s timeout bounds how long
        ' the UI waits. The cache bypass forces a fresh answer.
        request.Timeout = 5000

        Try

            Select Case _parentPanel.GetChannelButton().GetSource()
                Case ProgramGuidePanel.GuideSource.Primary
                    Dim data As JArray
                    Using response = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
                        ' Primary answers are an array, and only its first element is read.
                        data = JsonConvert.DeserializeObject(reader.ReadToEnd())
                    End Using

                    Try
                        ' The placeholder table string in the image field is replaced by the
                        ' page's image server. Any failure in this block only hides the picture.
                        AppHost.GetMainForm().GetGuidePage().PreviewPicture.LoadAsync(data(0)(StringTable.GetString(-352572459)).ToString.Replace(StringTable.GetString(-352572477), AppHost.GetMainForm().GetGuidePage().GetImageServer()))
                        ' Clearing Image right after LoadAsync removes the previous entry's
                        ' picture while the new one loads.
                        AppHost.GetMainForm().GetGuidePage().PreviewPicture.Image = Nothing
                        AppHost.GetMainForm().GetGuidePage().PreviewPicture.Visible = True
                    Catch
                        AppHost.GetMainForm().GetGuidePage().PreviewPicture.Visible = False
                    End Try

                    AppHost.GetMainForm().GetGuidePage().CurrentTitleLabel.Text = data(0)(StringTable.GetString(-352573246))
                    AppHost.GetMainForm().GetGuidePage().CurrentDescriptionTextbox.Text = data(0)(StringTable.GetString(-352572468))
                    AppHost.GetMainForm().GetGuidePage().CurrentFromto.Text = data(0)(StringTable.GetString(-352572868)).ToString & StringTable.GetString(-352564800) & Captvty.Functions.FormatDuration(_lenTimeSpan) & StringTable.GetString(-352551496)
                    AppHost.GetMainForm().GetGuidePage().CurrentChannel.Text = data(0)(StringTable.GetString(-352572885))

                    Exit Select
                Case ProgramGuidePanel.GuideSource.Secondary
                    Dim data As JObject
                    Using response = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
                        data = JsonConvert.DeserializeObject(reader.ReadToEnd())
                    End Using
                    Dim url = CStr(data(StringTable.GetString(-352572908))(StringTable.GetString(-352572927)))
                    If url IsNot Nothing Then
                        If url.StartsWith(StringTable.GetString(-352572814)) Then
                            AppHost.GetMainForm().GetGuidePage().PreviewPicture.LoadAsync(Uri.UriSchemeHttp & Uri.SchemeDelimiter & url.Substring(2))
                        ElseIf url.StartsWith(Uri.UriSchemeHttp) Then
                            AppHost.GetMainForm().GetGuidePage().PreviewPicture.LoadAsync(url)
                        End If
                        AppHost.GetMainForm().GetGuidePage().PreviewPicture.Image = Nothing
                        AppHost.GetMainForm().GetGuidePage().PreviewPicture.Visible = True

                    Else
                        AppHost.GetMainForm().GetGuidePage().PreviewPicture.Visible = False
                    End If

                    AppHost.GetMainForm().GetGuidePage().CurrentTitleLabel.Text = data(StringTable.GetString(-352572656))
                    ' Each optional field has its own Try, so a missing one blanks only that
                    ' control.
                    Try
                        AppHost.GetMainForm().GetGuidePage().CurrentDescriptionTextbox.Text = data(StringTable.GetString(-352572805))
                    Catch
                        AppHost.GetMainForm().GetGuidePage().CurrentDescriptionTextbox.Text = Nothing
                    End Try
                    Try
                        AppHost.GetMainForm().GetGuidePage().CurrentFromto.Text = data(StringTable.GetString(-352572822)).ToString & StringTable.GetString(-352564800) & Captvty.Functions.FormatDuration(_lenTimeSpan) & StringTable.GetString(-352551496)
                    Catch
                        ' Without the time field, the line falls back to the duration alone.
                        AppHost.GetMainForm().GetGuidePage().CurrentFromto.Text = Captvty.Functions.FormatDuration(_lenTimeSpan)
                    End Try
                    Try
                        AppHost.GetMainForm().GetGuidePage().CurrentChannel.Text = data(StringTable.GetString(-352572841))
                    Catch
                        AppHost.GetMainForm().GetGuidePage().CurrentChannel.Text = Nothing
                    End Try
                    Exit Select
            End Select
        Catch
            ' Any request or parse failure falls back to the button's own title and duration. The
            ' other preview controls keep their earlier content.
            AppHost.GetMainForm().GetGuidePage().CurrentTitleLabel.Text = _titleText
            AppHost.GetMainForm().GetGuidePage().CurrentFromto.Text = Captvty.Functions.FormatDuration(_lenTimeSpan)
        End Try

        AppHost.GetMainForm().GetGuidePage().CurrentDate.Text = _titleString

        ' PreviewArea holds at most one control at index 0. The old one is removed and disposed,
        ' then a new record button is added; for ended broadcasts it is only removed.
        If Not HasEnded() Then
            Dim webBtn As New IconButton2
            ' The preview button runs the same TimerExec as a press in the button's own region.
            AddHandler webBtn.Click, Sub(sender, args) TimerExec()
            If AppHost.GetMainForm().GetGuidePage().PreviewArea.Controls.Count > 0 Then
                Dim oldControl = AppHost.GetMainForm().GetGuidePage().PreviewArea.Controls(0)
                AppHost.GetMainForm().GetGuidePage().PreviewArea.Controls.RemoveAt(0)
                oldControl.Dispose()
            End If
            AppHost.GetMainForm().GetGuidePage().PreviewArea.Controls.Add(webBtn)
        Else
            If AppHost.GetMainForm().GetGuidePage().PreviewArea.Controls.Count > 0 Then
                Dim oldControl = AppHost.GetMainForm().GetGuidePage().PreviewArea.Controls(0)
                AppHost.GetMainForm().GetGuidePage().PreviewArea.Controls.RemoveAt(0)
                oldControl.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts or schedules recording of this broadcast, and does nothing once HasEnded is true.
    ''' Both warning boxes are only informational; recording proceeds after they close.
    ''' </summary>
    Private Sub TimerExec()

        'start broadcast

        If Not HasEnded() Then

            If _parentPanel.GetChannelButton().ShowsStartWarning() Then
                MessageBox.Show(StringTable.GetString(-352572853), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If _parentPanel.GetChannelButton().ShowsErrorWarning() Then
                MessageBox.Show(StringTable.GetString(-352574123), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.[Error])
            End If

            ' Packet channels start packet recording directly, skipping the scheduler and title
            ' building.
            If _parentPanel.GetChannelButton().IsPacket() Then

                'start pack-based stream

                Captvty.Functions.StartPacketRecording(True)

            Else

                'start channelbased stream

                Dim f As ScheduledRecorder
                Dim title As String = _titleText
                Dim channelName As String

                If _parentPanel.GetChannelButton().ApplyAllEntry() Then

                    'handle providers with apply-to-all-channel-config

                    If _parentPanel.GetChannelButton().DefaultTimerMode() Then

                        'timer mode

                        f = New ScheduledRecorder(_parentPanel.GetChannelButton().Provider(), _parentPanel.GetChannelButton().CustomCmdSettingsEnabled(), CType(_parentPanel.GetChannelButton().GetChannel(), AppData.Channel))

                        channelName = _parentPanel.GetChannelButton().Text
                    Else

                        'direct mode

                        Dim splitter = _parentPanel.GetChannelButton().Provider().Split(";"c)(_parentPanel.GetChannelIndex())
                        ' Provider holds one "name,source" entry per channel, separated by ';' and
                        ' picked by the panel's channel index. With "A,x;B,y" and index 1, the
                        ' source is y and the name is B.
                        Dim providerSource As New StreamSource(splitter.Split(","c)(1))
                        providerSource.SetCustomCommandEnabled(_parentPanel.GetChannelButton().CustomCmdSettingsEnabled())
                        providerSource.SetIsTarget(True)

                        f = New ScheduledRecorder(providerSource, CType(_parentPanel.GetChannelButton().GetChannel(), AppData.Channel))
                        channelName = splitter.Split(","c)(0)
                    End If
                Else

                    'handle providers without apply-to-all-channel-config

                    If _parentPanel.GetChannelButton().IsDirectStream() Then

                        ' Here the whole DirectProvider value is passed as the source. The other
                        ' branch splits it per channel, as in the apply-to-all case.
                        f = New ScheduledRecorder(_parentPanel.GetChannelButton().DirectProvider(), ScheduledRecorder.SourceType.Direct, CType(_parentPanel.GetChannelButton().GetChannel(), AppData.Channel), AddressHelper.ResolveAddress(_parentPanel.GetChannelButton().ProviderTarget()), False)
                        channelName = _parentPanel.GetChannelButton().Text
                    Else

                        'directstream & timer mode

                        Dim splitter = _parentPanel.GetChannelButton().DirectProvider().Split(";"c)(_parentPanel.GetChannelIndex())
                        Dim providerIp As String = splitter.Split(","c)(1)
                        f = New ScheduledRecorder(providerIp, ScheduledRecorder.SourceType.Direct, CType(_parentPanel.GetChannelButton().GetChannel(), AppData.Channel), AddressHelper.ResolveAddress(_parentPanel.GetChannelButton().ProviderTarget()), False)
                        channelName = splitter.Split(","c)(0)
                    End If
                End If

                ' The recording title is the broadcast title followed by the channel name, placed
                ' between two table strings.
                title = title & StringTable.GetString(-352564800) & channelName & StringTable.GetString(-352551496)

                If IsOnAir() Then
                    ' An on-air broadcast is scheduled with no start and only its end; a future
                    ' one gets both times, converted to local time.
                    f.Schedule(title, Nothing, _toOffset.LocalDateTime)
                Else
                    f.Schedule(title, _fromOffset.LocalDateTime, _toOffset.LocalDateTime)
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' For window message 32, the cursor loaded with id 32649 is set and a zero result
        ' returned. The base handler never sees this message.
        If m.Msg = 32 Then
            Captvty.Functions.SetCursor(CInt(Captvty.Functions.LoadCursor(0, 32649)))
            m.Result = IntPtr.Zero
        Else
            MyBase.WndProc(m)
        End If
    End Sub

End Class
