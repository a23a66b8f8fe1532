' Edits and runs a download command for an external command-line tool, using fields that are each
' switched on by a check box. LoadUrl splits a pasted URL into those fields, and the check boxes
' enable or disable the input beside each one. getCmdRtmpdump turns the checked fields into one
' argument string. TestConfiguration runs the tool briefly with that string and reports what its
' error output says. ManuallyAddDownloadItem starts the same command with an output file and hands
' the running process to the Main form's download list. Both need this control to be hosted on the
' Main form, whose URL box supplies the source address.
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions

Public NotInheritable Class CustomUrlConfigurator

#Region "Variables"
    ''' <summary>
    ''' Holds the test button's caption while it shows "Testing...", so TestConfiguration can
    ''' restore it afterwards.
    ''' </summary>
    Private configuratorText As String
#End Region

#Region "Methods"

    Public Sub LoadUrl(ByVal url As String)
        ' The application is what stands before "//", else the first segment of the path; the play
        ' path is the rest.
        Dim urlRegex As New Regex("^(?<L>\w+):\/\/(?<N>[^:\/]+)(?:\:(?<C>\d{1,5}))?\/(?<A>[^\s]+?(?=\/\/)|[^\/\s]+)\/+(?<Y>[^\s]+)(?:\s+live=1)?(?:\s+swfUrl=(?<W>\S+))?(?:\s+pageUrl=(?<V>\S+))?\s*$", RegexOptions.IgnoreCase)
        ' When the URL does not match, every group is empty, so the fields are cleared and the
        ' port falls back to 1935.
        Dim m As Match = urlRegex.Match(url)
        Dim protocol = m.Groups("L").Value.ToLower()
        ' An unrecognised or missing protocol leaves the combo's selection as it was; the indexes
        ' follow the list order given in getCmdRtmpdump.
        Select Case protocol
            Case "rtmp"
                QualityCombo.SelectedIndex = 0
            Case "rtmpe"
                QualityCombo.SelectedIndex = 1
            Case "rtmps"
                QualityCombo.SelectedIndex = 2
            Case "rtmpt"
                QualityCombo.SelectedIndex = 3
            Case "rtmpte"
                QualityCombo.SelectedIndex = 4
            Case "rtmfp"
                QualityCombo.SelectedIndex = 5

        End Select

        ' Leading and trailing dots are trimmed from the host.
        Me.NOptionText.Text = m.Groups("N").Value.Trim("."c)
        If Not String.IsNullOrEmpty(m.Groups("C").Value.Trim("/"c)) Then
            Me.COptionText.Text = m.Groups("C").Value.Trim("/"c)
        Else
            Me.COptionText.Text = 1935
        End If
        Me.AOptionText.Text = m.Groups("A").Value.Trim("/"c)
        Me.YOptionText.Text = m.Groups("Y").Value.Trim("/"c)
        Me.WOptionText.Text = m.Groups("W").Value
        ' The output name drops any query and extension, so "stream.flv?x=1" becomes "stream".
        Me.OutputNameText.Text = Path.GetFileNameWithoutExtension(m.Groups("Y").Value.Split("?"c)(0))
    End Sub

    ''' <summary>
    ''' Each handled check box must sit in the layout cell directly left of the input it governs;
    ''' checking the box enables that input and unchecking disables it.
    ''' </summary>
    Private Sub InitializeCustomUrl(ByVal sender As Object, ByVal e As EventArgs) Handles YOptionCheck.CheckedChanged, WOptionCheck.CheckedChanged, LOptionCheck.CheckedChanged, COptionCheck.CheckedChanged, NOptionCheck.CheckedChanged, AOptionCheck.CheckedChanged
        Dim loc As TableLayoutPanelCellPosition = Me.RtmpdumpLayout.GetPositionFromControl(DirectCast(sender, Control))
        Dim c As Control = Me.RtmpdumpLayout.GetControlFromPosition(loc.Column + 1, loc.Row)
        c.Enabled = DirectCast(sender, CheckBox).Checked
    End Sub

    Private Sub TestConfiguration(ByVal sender As Object, ByVal e As EventArgs) Handles TestButton.Click
        ' The button is disabled and relabelled, and DoEvents lets that change and the wait cursor
        ' repaint before the blocking run below.
        DirectCast(sender, Button).Enabled = False
        Me.configuratorText = DirectCast(sender, Button).Text
        DirectCast(sender, Button).Text = "Testing..."

        Application.UseWaitCursor = True
        Application.DoEvents()

        ' The tool runs synchronously on the UI thread with the current arguments plus "-m 1".
        Dim p As New Process
        p.StartInfo = New ProcessStartInfo With {
            .FileName = AppConfig.StoreFolderPath2,
            .Arguments = getCmdRtmpdump(False) & " -m 1",
            .CreateNoWindow = True,
            .ErrorDialog = False,
            .UseShellExecute = False,
            .RedirectStandardError = True}

        p.Start()
        ' Standard error is read to the end before WaitForExit, so a full pipe cannot stall the
        ' child while this thread waits.
        Dim errstr = p.StandardError.ReadToEnd()
        p.WaitForExit()
        p.Dispose()

        Application.UseWaitCursor = False

        DirectCast(sender, Button).Text = Me.configuratorText
        DirectCast(sender, Button).Enabled = True

        ' This server reply counts as a detected stream: figures are pulled from the error text
        ' and the URL is remembered.
        If errstr.Contains("ERROR: Failed to connect, server did not reply") Then
            ' Fractions are cut by splitting on the dot, so "12.7" becomes 12 seconds, shown as
            ' 00:00:12.
            Dim ts As TimeSpan = TimeSpan.FromSeconds(CDbl(Regex.Match(errstr, "WriteN(?:.|\n)+?([\d\.]+?)s bytes in").Groups(1).Value.Trim.Split("."c)(0)))
            Dim W As Integer = Integer.Parse(Regex.Match(errstr, "written to: ([\d\.]+?) bytes").Groups(1).Value.Trim.Split("."c)(0))
            Dim H As Integer = Integer.Parse(Regex.Match(errstr, "(?:.|\n)+total: ([\d\.]+?)s").Groups(1).Value.Trim.Split("."c)(0))
            ' The rate keeps its fraction and is parsed with the invariant culture, so the dot
            ' reads as a decimal point; it is shown to one decimal place.
            Dim S As Double = Double.Parse(Regex.Match(errstr, "(?:.|\n)+rate to: ([\d\.]+?) kB per").Groups(1).Value.Trim, CultureInfo.InvariantCulture)
            Dim F As String = Regex.Match(errstr, "filename: ([\d\.]+?~[\d\.]+?bytes)").Groups(1).Value.Trim
            Dim O As String = Regex.Match(errstr, "output to: ([\d\.]+?)bytes").Groups(1).Value.Trim

            Dim msg As String = "Time:" & ts.ToString & vbCrLf
            msg &= "written to:" & W & "~" & H & vbCrLf
            msg &= "output to:" & S.ToString("0.0") & "kB/s"
            msg &= "filename:" & F & vbCrLf
            msg &= "output to: " & O

            MessageBox.Show("A subscription stream was detected:" & vbCrLf & msg & vbCrLf, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The URL is added to Main's combo only if it is not already listed, so repeated tests
            ' add no duplicates.
            My.Forms.Main.Invoke(New SimpleCallback(Sub()
                                                        If Not My.Forms.Main.cboUrl.Items.Contains(My.Forms.Main.cboUrl.Text) Then
                                                            My.Forms.Main.cboUrl.Items.Add(My.Forms.Main.cboUrl.Text)
                                                        End If
                                                    End Sub))
            Exit Sub
        End If

        ' Each "ERROR:" line adds its text on a line of its own; with none, safeError stays
        ' Nothing and only the base message shows.
        Dim safeError As String = Nothing
        For Each errorMatch As Match In Regex.Matches(errstr, "ERROR:(.+)")
            safeError &= vbCrLf & errorMatch.Groups(1).Value.Trim & vbCrLf
        Next
        MessageBox.Show("Test failed. Please try again." & safeError, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Builds the argument string from the URL in Main's combo and from each checked field; fn adds
    ''' the output file.
    ''' </summary>
    Private Function getCmdRtmpdump(ByVal fn As Boolean) As String
        Dim tmp As String = "-r " & DirectCast(Me.FindForm(), Main).cboUrl.Text & " "
        ' The list's order is RTMP, RTMPE, RTMPS, RTMPT, RTMPTE, RTMFP; the tool numbers them
        ' RTMP 0, RTMPT 1, RTMPE 2, RTMPTE 3, RTMPS 4, RTMFP 8.
        tmp &= If(LOptionCheck.Checked, " --protocol " & {0, 2, 4, 1, 3, 8}(QualityCombo.SelectedIndex), String.Empty)
        ' A port is always passed: the typed one when the box is checked, otherwise
        ' AppConfig.RtmpPort.
        tmp &= IIf(COptionCheck.Checked, " --port " & COptionText.Text, " --port " & AppConfig.RtmpPort)
        tmp &= IIf(NOptionCheck.Checked, " --host " & NOptionText.Text, String.Empty)
        tmp &= IIf(AOptionCheck.Checked, " --app " & AOptionText.Text & " ", String.Empty)
        tmp &= IIf(YOptionCheck.Checked, " --playpath " & YOptionText.Text & " ", String.Empty)
        tmp &= IIf(WOptionCheck.Checked, " --swfUrl " & WOptionText.Text & " ", String.Empty)
        ' The live option is a bare flag with no value.
        tmp &= IIf(VOptionCheck.Checked, " --live", String.Empty)

        tmp &= " "

        ' Only the output path is quoted, so it may contain spaces. It lies in a Streams folder
        ' under AppConfig.AppVersion, with the extension forced to .flv.
        If fn Then tmp &= " --flv """ & Path.Combine(AppConfig.AppVersion, "Streams", Path.ChangeExtension(OutputNameText.Text, ".flv")) & """ "

        Return tmp
    End Function

    ''' <summary>
    ''' Switching to the programs tab and refreshing it makes Main show its download list before the
    ''' process starts.
    ''' </summary>
    Private Sub ManuallyAddDownloadItem(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        My.Forms.Main.tcMain.SelectedTab = My.Forms.Main.GetProgramsTab
        My.Forms.Main.tcMain.Refresh()

        Dim outflnml As String = Path.ChangeExtension(OutputNameText.Text, ".flv")
        ' CreateDirectory does nothing when the folder already exists, so the output folder is
        ' ready before the overwrite check.
        Directory.CreateDirectory(Path.Combine(AppConfig.AppVersion, "Streams"))
        Dim outpath = Path.Combine(AppConfig.AppVersion, "Streams", outflnml)

        ' Answering No returns without starting anything; Yes goes on and lets the tool write to
        ' the same path.
        If File.Exists(outpath) AndAlso DialogResult.No = MessageBox.Show("File already exists:" & vbCrLf & outpath & vbCrLf & "Overwrite?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) Then Exit Sub
        Dim d As New DumpProcess()
        ' Main's handlers receive the tool's error lines and its exit; Exited is raised only
        ' because EnableRaisingEvents is set below.
        AddHandler d.ErrorDataReceived, AddressOf DirectCast(Me.FindForm(), Main).externalDumpExeErrorOutputHandler
        AddHandler d.Exited, AddressOf DirectCast(Me.FindForm(), Main).externalDumpExeExitHandler
        d.Errors = 0
        d.Filename = OutputNameText.Text
        d.DestinationPath = outpath
        Dim p As DumpProcess = d
        d.StartInfo = New ProcessStartInfo With {
            .FileName = AppConfig.StoreFolderPath2,
            .Arguments = getCmdRtmpdump(True),
            .CreateNoWindow = True,
            .ErrorDialog = False,
            .UseShellExecute = False,
            .RedirectStandardError = True}
        p.EnableRaisingEvents = True
        p.Start()
        ' The list item is added after Start because the process Id exists only once the process
        ' runs.
        My.Forms.Main.Invoke(My.Forms.Main.DownloadListAddOrAttachItem, 0UI, d.Filename, d.Id, d.DestinationPath, DownloadListViewItem.DownloadState.Downloading, Nothing)
        Functions.ProgramHistory.saveProgramHistorys()
        ' Asynchronous error reading must begin after Start; from here each line goes to Main's
        ' ErrorDataReceived handler.
        d.BeginErrorReadLine()
    End Sub

#End Region

End Class
