' Collects the start and end of one recording, either starting now or scheduled, with optional
' pre- and post-padding in minutes. Load reads the padding settings from the settings file and
' fills the pickers. The pickers and radio buttons keep the mdtBegin, mdtEnd and mbIsScheduled
' fields in step. The compute methods turn those fields and the padding controls into the padded
' start and end. OK validates the range, may change a scheduled record that starts too soon into
' an immediate one, and writes the padding back before closing.
Imports System.Text
Imports System.Text.RegularExpressions

Friend NotInheritable Class RecordingScheduleForm

    ''' <summary>
    ''' Gets the begin of the record, moved back by the pre-padding when scheduled.
    ''' </summary>
    ''' <returns>Nullable(Of DateTime).</returns>
    Public Function ComputeRecordStart() As DateTime?
        ' Immediate records start at the current time, so pre-padding only applies in scheduled
        ' mode.
        If RdbNow.Checked Then
            Return Now
        Else
            ' Boolean.GetHashCode gives 1 for True and 0 for False, so an unchecked box cancels
            ' the padding. For example, checked with 5 minutes and a begin of 20:00 gives 19:55.
            Dim begin As DateTime = mdtBegin.Value.AddMinutes(Convert.ToDouble(-ChkPrePadding.Checked.GetHashCode() * NudPrePadding.Value))
            Return Captvty.Functions.cgs(begin)
        End If
    End Function

    ''' <summary>
    ''' The begin of the record, without padding.
    ''' </summary>
    Private mdtBegin As DateTime?

    ''' <summary>
    ''' The end of the record, without padding.
    ''' </summary>
    Private mdtEnd As DateTime?

    Public Sub New(programName As String, _
                Optional beginTime As DateTime? = Nothing, Optional endTime As DateTime? = Nothing)

        ' The begin and end fields are set before InitializeComponent, so the pickers can be
        ' filled from them in Load.
        If Not beginTime.HasValue Then
            SetBeginValue(Now)
        Else
            SetBeginValue(beginTime)
        End If

        ' Assign given end date if it exists, otherwise half an hour from now
        If Not endTime.HasValue Then
            SetEndValue(Now.AddMinutes(30))
        Else
            SetEndValue(endTime)
        End If

        ' use the system dialog font
        Me.Font = SystemFonts.MessageBoxFont

        InitializeComponent()

        Icon = AppHost.Current().MainForm().Icon
        Text = StringTable.aug(-352500185) & programName

        ' a given begin date means a scheduled record
        RdbScheduled.Checked = beginTime.HasValue
    End Sub

    ''' <summary>
    ''' The padding setting holds four colon-separated fields: pre-padding flag, pre-padding
    ''' minutes, post-padding flag and post-padding minutes. A value that does not match the pattern
    ''' falls back to both paddings unchecked at 5 minutes.
    ''' </summary>
    Private Sub RecordingScheduleForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim paddingSettings As New StringBuilder(20)
        Captvty.Functions.cgs(StringTable.aug(-352500737), StringTable.aug(-352500753), StringTable.aug(-352500770), paddingSettings, paddingSettings.Capacity, AppConfig.SettingsFilePath)

        If Not Regex.IsMatch(paddingSettings.ToString(), StringTable.aug(-352500792)) Then
            ChkPrePadding.Checked = False
            NudPrePadding.Value = 5
            ChkPostPadding.Checked = False
            NudPostPadding.Value = 5
        Else
            Dim parts As String() = paddingSettings.ToString().Split(":"c)
            ' Any non-zero flag counts as checked, the same 1 or 0 that SavePaddingAndClose
            ' writes.
            ChkPrePadding.Checked = CDbl(parts(0)) <> 0
            NudPrePadding.Value = Convert.ToInt16(parts(1))
            ChkPostPadding.Checked = CDbl(parts(2)) <> 0
            NudPostPadding.Value = Convert.ToInt16(parts(3))
        End If

        DtpBegin.adh(True)
        DtpEnd.adh(True)
        ' The values are assigned between the adh(True) and adh(False) calls on both pickers.
        DtpBegin.Value = mdtBegin.Value
        DtpEnd.Value = mdtEnd.Value
        DtpBegin.adh(False)
        DtpEnd.adh(False)

        If RdbScheduled.Checked Then
            Dim currentTimezoneOffset As TimeSpan = TimeZoneInfo.Local.BaseUtcOffset

            ' The warning is shown only for scheduled records when the local base offset differs
            ' from the server zone's. The last format argument depends on whether the server zone
            ' is in daylight time at the begin value.
            If TimeZoneInfo.Local.BaseUtcOffset <> AppConfig.ServerTimeZone.BaseUtcOffset Then
                If AppConfig.ServerTimeZone.IsDaylightSavingTime(mdtBegin.Value) Then
                    LblLocalTZWarning.Text = String.Format(LblLocalTZWarning.Text,
                                                           If(currentTimezoneOffset < TimeSpan.Zero, StringTable.aug(-352551626), StringTable.aug(-352501210)),
                                                           currentTimezoneOffset.ToString(), StringTable.aug(-352501224)) ' Stand-in: its text is no TimeSpan format, so the default one is used.
                Else
                    LblLocalTZWarning.Text = String.Format(LblLocalTZWarning.Text,
                                                           If(currentTimezoneOffset < TimeSpan.Zero, StringTable.aug(-352551626), StringTable.aug(-352501210)),
                                                           currentTimezoneOffset.ToString(), StringTable.aug(-352501071)) ' Stand-in: its text is no TimeSpan format, so the default one is used.
                End If
                TlpLocalTZWarning.Visible = True
            End If
        End If
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' The padded end must be strictly later than the padded start; equal values are rejected
        ' too.
        If (ComputeRecordEnd() <= ComputeRecordStart()) Then
            MessageBox.Show(StringTable.aug(-352501038), Application.ProductName,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf (Not IsScheduled()) Then
            SavePaddingAndClose()
        Else
            Dim time As DateTime = Captvty.Functions.cgs(Now)

            If (GetBeginValue() < time) Then
                MessageBox.Show(StringTable.aug(-352502373), Application.ProductName,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Else
                ' A begin equal to the current time, or one that falls within the pre-padding
                ' window, switches the record to immediate. For example, at 20:00 with 5 minutes
                ' of pre-padding checked, a begin of 20:04 is not later than 20:05, so it is no
                ' longer scheduled.
                If (GetBeginValue() = time) Then _
                    SetScheduled(False)

                If (GetBeginValue() <= time.AddMinutes(Convert.ToDouble(ChkPrePadding.Checked.GetHashCode() * NudPrePadding.Value))) Then _
                    SetScheduled(False)
                SavePaddingAndClose()
            End If
        End If
    End Sub

    Private Sub RdbScheduled_CheckedChanged(sender As Object, e As EventArgs) Handles RdbScheduled.CheckedChanged
        SetScheduled(RdbScheduled.Checked)
        ' Enabling DtpBegin raises EnabledChanged, which moves focus to the begin picker.
        TlpWarning.Visible = IsScheduled()
        DtpBegin.Enabled = IsScheduled()
    End Sub


    Private Sub DtpBegin_EnabledChanged(sender As Object, e As EventArgs) Handles DtpBegin.EnabledChanged
        DtpBegin.Focus()
    End Sub

    ''' <summary>
    ''' Both fields are refreshed from both pickers, whichever picker changed.
    ''' </summary>
    Private Sub Dtp_ValueChanged(sender As Object, e As EventArgs) Handles DtpBegin.ValueChanged, DtpEnd.ValueChanged
        SetBeginValue(DtpBegin.Value)
        SetEndValue(DtpEnd.Value)
    End Sub

    Public Sub SetBeginValue(value As DateTime?)
        mdtBegin = value
    End Sub

    Public Function GetBeginValue() As DateTime?
        ' Reads .Value, so it expects mdtBegin to be set; the constructor always sets it.
        Return Captvty.Functions.cgs(mdtBegin.Value)

    End Function

    Public Function ComputeRecordEnd() As DateTime?
        ' This uses the same 1-or-0 factor as the start, so with post-padding checked at 5 minutes
        ' an end of 21:00 becomes 21:05.
        Dim recordEnd As DateTime = mdtEnd.Value.AddMinutes(Convert.ToDouble(ChkPostPadding.Checked.GetHashCode() * NudPostPadding.Value))
        Return Captvty.Functions.cgs(recordEnd)
    End Function

    Public Sub SetEndValue(value As DateTime?)
        mdtEnd = value
    End Sub

    Public Function IsScheduled() As Boolean
        Return mbIsScheduled
    End Function

    Public Sub SetScheduled(value As Boolean)
        mbIsScheduled = value
    End Sub
    ''' <summary>
    ''' Kept apart from the radio button. BtnOK_Click can clear it while RdbScheduled stays checked.
    ''' </summary>
    Private mbIsScheduled As Boolean

    ''' <summary>
    ''' In immediate mode the start is re-read from the clock on each call, so repeated calls return
    ''' a shrinking duration.
    ''' </summary>
    Public Function GetRemainingDuration() As TimeSpan
        Dim recordEnd As DateTime? = ComputeRecordEnd()
        Dim recordStart As DateTime? = ComputeRecordStart()

        Return (recordEnd - recordStart).Value

    End Function

    ''' <summary>
    ''' A scheduled begin already in the past takes priority over the duration texts. After that,
    ''' durations under an hour show whole minutes (45.7 becomes 45), and durations under a day use
    ''' the default TimeSpan text.
    ''' </summary>
    Private Function GetStatusText() As String
        If (IsScheduled()) Then
            Dim time As DateTime? = GetBeginValue()

            If (time < Captvty.Functions.cgs(Now)) Then _
                Return StringTable.aug(-352502704)
        End If

        If (GetRemainingDuration() < TimeSpan.Zero) Then
            Return StringTable.aug(-352502713)
        ElseIf (GetRemainingDuration() = TimeSpan.Zero) Then
            Return StringTable.aug(-352502604)
        ElseIf (GetRemainingDuration().TotalHours < 1) Then
            Return Math.Floor(GetRemainingDuration().TotalMinutes) & StringTable.aug(-352578746)
        ElseIf (GetRemainingDuration().TotalDays < 1) Then
            Return GetRemainingDuration().ToString() ' Stand-in: its text is no TimeSpan format, so the default one is used.
        Else
            ' TotalHours is fractional and Minutes is only the minute component. For example,
            ' 26h30m passes 26.5 and 30.
            Return String.Format(StringTable.aug(-352502632), GetRemainingDuration().TotalHours, GetRemainingDuration().Minutes)
        End If
    End Function

    ''' <summary>
    ''' This writes back under the same two keys that Load reads, with the flags as 1 or 0. Setting
    ''' DialogResult closes the form when it is shown modally.
    ''' </summary>
    Private Sub SavePaddingAndClose()
        Dim paddingSettings As String = String.Format(StringTable.aug(-352502541), _
                                                      ChkPrePadding.Checked.GetHashCode(), _
                                                      NudPrePadding.Value, _
                                                      ChkPostPadding.Checked.GetHashCode(), _
                                                      NudPostPadding.Value)

        Captvty.Functions.cgs(StringTable.aug(-352500737), StringTable.aug(-352500753), paddingSettings, AppConfig.SettingsFilePath)
        DialogResult = DialogResult.OK
    End Sub

    Private Sub TimRefresh_Tick(sender As Object, e As EventArgs) Handles TimRefresh.Tick
        LblComputedDuration.Text = StringTable.aug(-352502555) & GetStatusText()
        ' The wake-timer panel follows the radio button rather than mbIsScheduled, and it is
        ' hidden whenever RecordingState.bkc() returns True.
        TlpWakeTimer.Visible = RdbScheduled.Checked AndAlso Not RecordingState.bkc()
    End Sub

    Private Sub LblWakeHelp_Click(sender As Object, e As EventArgs) Handles LblWakeHelp.Click
        ' UseShellExecute lets the shell resolve the target rather than starting it as an
        ' executable path directly.
        Process.Start(New ProcessStartInfo(StringTable.aug(-352501994)) With {.Arguments = StringTable.aug(-352502016), .UseShellExecute = True})
    End Sub

End Class
