Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Threading

Public NotInheritable Class TranscodeListViewItem
    Inherits ListViewItem

    ''' <summary>
    ''' Replaced by ModifyItemToReflectFileExtension after a transcode succeeds.
    ''' </summary>
    Protected Friend FilePath As String
        '/ Clean name (without group and dot).
    Private fileToProcessName As String
        '/ Lowercase file extension.
    Private selectedExtension As String
    Protected Friend Tags As List(Of String)
        '/ Media info.
    Protected Friend Title As String
    Protected Friend Resolution As Size
    Protected Friend AspectRatio As String
    Protected Friend Duration As TimeSpan
    Protected Friend Bitrate As Integer
    Protected Friend FrameRate As Single
    Protected Friend AudioTracks As New List(Of String)
    Protected Friend AudioBitrates As New List(Of Integer)
    Protected Friend SubtitleTracks As New List(Of String)
    Protected Friend SubtitleBitrates As New List(Of Integer)
    Protected Friend OverallBitrate As Integer
        '/ Signaled when media info has been collected.
    Private complete As ManualResetEvent
    Private WithEvents BwGetMediaInfo As BackgroundWorker, BwTranscode As BackgroundWorker, BwConcatenate As BackgroundWorker, BwMPEG2TSFix As BackgroundWorker, BwMPEG4Fix As BackgroundWorker
        '/ Set when processing is finished.
    Protected Friend OutputPath As String = Nothing, ErrorDetail As String = Nothing
    ''' <summary>
    ''' Set inside the DoWork handlers and cleared in the completed handlers.
    ''' </summary>
    Protected Friend IsBusy As Boolean
    ''' <summary>
    ''' Holds -1 while work runs without a percentage.
    ''' </summary>
    Protected Friend Progress As Integer
    ''' <summary>
    ''' When not Unspecified, a transcode starts automatically after each media read, until a
    ''' transcode has finished.
    ''' </summary>
    Protected Friend TranscodeTarget As ContainerFormatMapper.ContainerFormat

    Public Sub New(ByVal fileToProcess As String)
        Call Me.New(fileToProcess, True, ContainerFormatMapper.ContainerFormat.Unspecified)
    End Sub
    Public Sub New(ByVal fileToProcess As String, ByVal action As ContainerFormatMapper.ContainerFormat)
        Call Me.New(fileToProcess, True, action)
    End Sub
    ''' <summary>
    ''' When autoStartProgressMonitor is False, complete stays Nothing until
    ''' InitializeBackgroundWorkers runs, so StartTranscode must not be called before then.
    ''' </summary>
    Public Sub New(ByVal fileToProcess As String, ByVal autoStartProgressMonitor As Boolean, Optional ByVal action As ContainerFormatMapper.ContainerFormat = ContainerFormatMapper.ContainerFormat.Unspecified)
        '/ Base.
        Call MyBase.New()

        Me.FilePath = fileToProcess
        Me.TranscodeTarget = action

        '/ Extract the cleaned up name for easier processing.
        Dim nameMatch As Match = Regex.Match(IO.Path.GetFileName(Me.FilePath), StringTable.aug(-352469272))
        ' Groups(0) is the whole match; when the pattern does not match, its Value is an empty
        ' string.
        Me.fileToProcessName = nameMatch.Groups(0).Value
        Try
            ' Lowercased so the extension comparisons do not depend on the file name's case.
            Me.selectedExtension = nameMatch.Groups(1).Value.ToLower()
        Catch : End Try

        Me.Text = Me.fileToProcessName
        Me.ToolTipText = Me.FilePath

        '/ Reserve subitems to fill later.
        Me.SubItems.AddRange(New String() {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})

        If autoStartProgressMonitor Then
            '/ Start listening for completion of GetMediaInfo().
            Me.InitializeBackgroundWorkers()
        End If
    End Sub

    Public Function Format2() As String
        Return Me.selectedExtension
    End Function
    ''' <summary>
    ''' Only the stored extension changes; FilePath and the displayed text stay as they are.
    ''' </summary>
    Public Sub Format2(ByVal value As String)
        Me.selectedExtension = value
    End Sub

    '/ TranscodeListViewItem.InitializeBackgroundWorkers
    '/ Initialize BackgroundWorker objects.
    Private Sub InitializeBackgroundWorkers()
        ' A fresh unsignaled event on every call, so a later StartTranscode checks this read
        ' rather than one from before the file changed.
        Me.complete = New ManualResetEvent(False)

        '/ Start the GetMediaInfo BackgroundWorker.
        Me.BwGetMediaInfo = New BackgroundWorker
        ' Started from the thread that created the item, so the completed handler that writes
        ' SubItems runs on that same thread.
        Me.BwGetMediaInfo.RunWorkerAsync()
    End Sub

    '/ Start selected transcode action.
    '/ <param>Action to run.</param>
    Public Sub StartTranscode(ByVal at As ContainerFormatMapper.ContainerFormat)
        '/ Test if file exists.
        Try
            ' FileInfo.Length throws when the file is missing; the message is shown and nothing
            ' starts.
            Dim sizeInBytes As Long = (New IO.FileInfo(Me.FilePath)).Length
        Catch ex As Exception
            MessageBox.Show(ex.Message(), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        '/ Don't run on undefined action or if it's already running.
        If at <> ContainerFormatMapper.ContainerFormat.Unspecified AndAlso Not Me.IsBusy Then
            '/ Sanity checks.
            If at = ContainerFormatMapper.ContainerFormat.MPEG4 AndAlso Me.selectedExtension = StringTable.aug(-352573601) Then
                '/ Target cannot be the same as source.
                Exit Sub
            End If
            ' Both format checks run before the check on complete, so a same-format request returns
            ' at once.
            If at = ContainerFormatMapper.ContainerFormat.Matroska AndAlso Me.selectedExtension = StringTable.aug(-352573627) Then
                '/ Target cannot be the same as source.
                Exit Sub
            End If

            ' While GetMediaInfo runs, the target is kept and this returns: its completed handler,
            ' which sets complete on this thread, starts the transcode once the read has ended.
            If Not Me.complete.WaitOne(0) Then
                Me.TranscodeTarget = at
                Exit Sub
            End If

            '/ Check if it is possible to continue.
            If Me.selectedExtension = StringTable.aug(-352578159) AndAlso Me.Title = StringTable.aug(-352469310) Then
                MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352470733) & Functions.ejf(Me.selectedExtension) & StringTable.aug(-352470751) & StringTable.aug(-352565256) & StringTable.aug(-352565256) & StringTable.aug(-352470621), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            ElseIf Me.selectedExtension = StringTable.aug(-352578146) Then
                MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352470549) & Functions.ejf(Me.selectedExtension) & StringTable.aug(-352470564), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' AudioTracks is filled by BwGetMediaInfo_DoWork, which is why the check on complete
            ' has to come before this check.
            If Me.AudioTracks.Count = 0 Then
                '/ We can't process a file with no audio.
                MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352471007), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '/ Start background worker to transcode file.
            Me.BwTranscode = New BackgroundWorker
            Me.BwTranscode.WorkerReportsProgress = True
            ' The target travels as e.Argument and is read back in BwTranscode_DoWork.
            Me.BwTranscode.RunWorkerAsync(at)
        End If
    End Sub

    Public Sub StartMpeg2TsFix()
        '/ Test if file exists.
        Try
            Dim sizeInBytes As Long = (New IO.FileInfo(Me.FilePath)).Length
        Catch ex As Exception
            MessageBox.Show(ex.Message(), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Me.BwMPEG2TSFix = New BackgroundWorker
        Me.BwMPEG2TSFix.WorkerReportsProgress = True
        Me.BwMPEG2TSFix.RunWorkerAsync()
    End Sub
    Public Sub StartMpeg4Fix()
        '/ Test if file exists.
        Try
            Dim sizeInBytes As Long = (New IO.FileInfo(Me.FilePath)).Length
        Catch ex As Exception
            MessageBox.Show(ex.Message(), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Me.BwMPEG4Fix = New BackgroundWorker
        Me.BwMPEG4Fix.WorkerReportsProgress = True
        Me.BwMPEG4Fix.RunWorkerAsync()
    End Sub
    Public Sub StartConcatenate()
        Me.BwConcatenate = New BackgroundWorker
        Me.BwConcatenate.WorkerReportsProgress = True
        Me.BwConcatenate.RunWorkerAsync()
    End Sub

    '/ Collect media info.
    Private Sub BwGetMediaInfo_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwGetMediaInfo.DoWork
        ' Each value is read in its own Try, so a missing or non-numeric field keeps only that
        ' member at its default (Nothing, empty Size or zero) and its column is left blank.
        Dim mt As New MediaInfoReader
        mt.asv(Me.FilePath)

        '/ Add video data if it's not missing.
        Try
            Me.Title = mt.asv(StreamKind.General, 0, StringTable.aug(-352470852), InfoFormat.Text, InfoFormat.Name)
        Catch : End Try
        Try
            Me.Resolution = New Size(CInt(mt.asv(StreamKind.Video, 0, StringTable.aug(-352470895), InfoFormat.Text, InfoFormat.Name)), CInt(mt.asv(StreamKind.Video, 0, StringTable.aug(-352470883), InfoFormat.Text, InfoFormat.Name)))
        Catch : End Try
        Try
            Me.AspectRatio = mt.asv(StreamKind.Video, 0, StringTable.aug(-352470898), InfoFormat.Text, InfoFormat.Name)
        Catch : End Try
        Try
            ' The value is in milliseconds, e.g. "5400000" becomes 01:30:00.
            Me.Duration = TimeSpan.FromMilliseconds(CDbl(mt.asv(StreamKind.General, 0, StringTable.aug(-352470802), InfoFormat.Text, InfoFormat.Name)))
        Catch : End Try
        Try
            Me.Bitrate = CInt(mt.asv(StreamKind.General, 0, StringTable.aug(-352470823), InfoFormat.Text, InfoFormat.Name))
        Catch : End Try
        Try
            ' InvariantCulture so "25.000" parses as 25 even where the current culture uses a
            ' decimal comma.
            Me.FrameRate = Single.Parse(mt.asv(StreamKind.Video, 0, StringTable.aug(-352470837), InfoFormat.Text, InfoFormat.Name), CultureInfo.InvariantCulture)
        Catch : End Try

        '/ Add audio data.
        Me.AudioTracks.Clear()
        Me.AudioBitrates.Clear()
        ' The bound is one less than what asv returns, so a result of zero skips the loop.
        For i As Integer = 0 To mt.asv(StreamKind.Audio, UInteger.MaxValue) - 1
            Dim bitrateString As String = mt.asv(StreamKind.Audio, i, StringTable.aug(-352470852), InfoFormat.Text, InfoFormat.Name)
            ' The text is appended after the separator only when non-empty, so no trailing
            ' separator appears.
            If Not String.IsNullOrEmpty(bitrateString) Then
                Me.AudioTracks.Add(mt.asv(StreamKind.Audio, i, StringTable.aug(-352525290), InfoFormat.Text, InfoFormat.Name) & StringTable.aug(-352572549) & bitrateString)
            Else
                Me.AudioTracks.Add(mt.asv(StreamKind.Audio, i, StringTable.aug(-352525290), InfoFormat.Text, InfoFormat.Name))
            End If

            Try
                Me.AudioBitrates.Add(CInt(mt.asv(StreamKind.Audio, i, StringTable.aug(-352470823), InfoFormat.Text, InfoFormat.Name)))
            Catch
                ' The 0 placeholder keeps AudioBitrates index-aligned with AudioTracks; the
                ' completed handler treats 0 as unknown and shows no rate.
                Me.AudioBitrates.Add(0)
            End Try
        Next

        '/ Add subtitle data.
        Me.SubtitleTracks.Clear()
        Me.SubtitleBitrates.Clear()
        For i As Integer = 0 To mt.asv(StreamKind.Text, UInteger.MaxValue) - 1
            Dim bitrateString As String = mt.asv(StreamKind.Text, i, StringTable.aug(-352470852), InfoFormat.Text, InfoFormat.Name)
            If Not String.IsNullOrEmpty(bitrateString) Then
                Me.SubtitleTracks.Add(mt.asv(StreamKind.Text, i, StringTable.aug(-352525290), InfoFormat.Text, InfoFormat.Name) & StringTable.aug(-352572549) & bitrateString)
            Else
                Me.SubtitleTracks.Add(mt.asv(StreamKind.Text, i, StringTable.aug(-352525290), InfoFormat.Text, InfoFormat.Name))
            End If

            Try
                Me.SubtitleBitrates.Add(CInt(mt.asv(StreamKind.Text, i, StringTable.aug(-352470823), InfoFormat.Text, InfoFormat.Name)))
            Catch
                ' Same placeholder rule: SubtitleBitrates stays index-aligned with SubtitleTracks.
                Me.SubtitleBitrates.Add(0)
            End Try
        Next

        '/ Add overall bitrate.
        Try
            Me.OverallBitrate = CInt(mt.asv(StreamKind.General, 0, StringTable.aug(-352470213), InfoFormat.Text, InfoFormat.Name))
        Catch : End Try
    End Sub
    '/ Update listview item.
    Private Sub BwGetMediaInfo_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwGetMediaInfo.RunWorkerCompleted
        '/ Update listview item for File column.
        Me.SubItems(1).Text = CStr(Functions.ejf(Me.selectedExtension))
        '/ Update listview item for Duration column.
        If Me.Duration <> Nothing Then
            ' Duration equals Nothing only when it is TimeSpan.Zero, so an unread or zero duration
            ' leaves the column empty.
            Me.SubItems(2).Text = String.Format(StringTable.aug(-352470226), Me.Duration)
        End If
        '/ Update listview item for Resolution column.
        If Not Me.Resolution.IsEmpty Then
            Me.SubItems(3).Text = String.Format(Functions.cgn, StringTable.aug(-352470270), Me.Resolution.Width, Me.Resolution.Height)
            If Not String.IsNullOrEmpty(Me.AspectRatio) Then
                Me.SubItems(3).Text &= StringTable.aug(-352564800) & Me.AspectRatio & StringTable.aug(-352551496)
            End If
        End If
        '/ Update listview item for Bitrate column.
        If Me.Bitrate > 0 Then
            ' Rounded to thousands, e.g. 1234567 shows as 1235; Math.Round sends midpoints to the
            ' even value, so 2500 shows as 2.
            Me.SubItems(4).Text = CStr(Math.Round(Me.Bitrate / 1000.0)) & StringTable.aug(-352509410)
        End If
        '/ Update listview item for Audio column.
        If Me.AudioTracks.Count > 0 Then
            Me.SubItems(5).Text = Me.AudioTracks(0)
            If Me.AudioBitrates.Count > 0 AndAlso Me.AudioBitrates(0) > 0 Then
                ' Only the first track is shown; 128000 shows as 128.
                Me.SubItems(5).Text &= String.Format(Functions.cgn, StringTable.aug(-352470260), Math.Round(Me.AudioBitrates(0) / 1000.0))
            End If
        Else
            Me.SubItems(5).Text = String.Empty
        End If
        '/ Update listview item for Frame Rate column.
        If Me.FrameRate > 0 Then
            Me.SubItems(6).Text = Me.FrameRate.ToString(StringTable.aug(-352565713), Functions.cgn) & StringTable.aug(-352470176)
        Else
            Me.SubItems(6).Text = String.Empty
        End If
        '/ Update listview item for Subtitle column.
        If Me.SubtitleTracks.Count > 0 Then
            Me.SubItems(7).Text = Me.SubtitleTracks(0)
            If Me.SubtitleBitrates.Count > 0 AndAlso Me.SubtitleBitrates(0) > 0 Then
                Me.SubItems(7).Text &= String.Format(Functions.cgn, StringTable.aug(-352470260), Math.Round(Me.SubtitleBitrates(0) / 1000.0))
            End If
        Else
            Me.SubItems(7).Text = String.Empty
        End If
        '/ Update listview item for Overall Bitrate column.
        If Me.OverallBitrate > 0 Then
            ' Not rounded, unlike the Bitrate column: 1234567 shows as 1234.567, with the current
            ' culture's decimal separator.
            Me.SubItems(8).Text = CStr(Me.OverallBitrate / 1000.0) & StringTable.aug(-352470161)
        End If

        '/ Media info has been collected.
        Me.complete.Set()

        '/ Continue with selected operation if one was given.
        If Me.TranscodeTarget <> ContainerFormatMapper.ContainerFormat.Unspecified Then
            ' A finished transcode clears the target, so the media read that follows it does not
            ' start it again.
            Me.StartTranscode(Me.TranscodeTarget)
        End If

    End Sub
    '/ Transcode file.
    Private Sub BwTranscode_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwTranscode.DoWork
        ' sender is the worker that raised DoWork, used here for progress reports.
        Dim action = CType(e.Argument, ContainerFormatMapper.ContainerFormat), worker As BackgroundWorker = sender

        '/ Run selected file activity.
        Select Case action
            Case ContainerFormatMapper.ContainerFormat.MPEG4
                ' Substring test against a single table string, not a list lookup; an empty
                ' extension always passes it.
                If StringTable.aug(-352470182).Contains(Me.selectedExtension) Then
                    '/ Exit if we have already transcoded.
                    If IO.File.Exists(IO.Path.ChangeExtension(Me.FilePath, StringTable.aug(-352573601))) Then
                        ' Setting e.Result makes the item switch to the existing output without
                        ' processing it again.
                        e.Result = StringTable.aug(-352573601)
                        Exit Sub
                    End If

                    '/ Start
                    Me.IsBusy = True
                    ' -1 means started with no percentage yet; the progress handler shows a fixed
                    ' label for it.
                    worker.ReportProgress(-1)

                    Dim ffmpeg As New Mpeg4Fixer(Me, worker)
                    ' On failure e.Result stays Nothing, so the completed handler leaves FilePath
                    ' unchanged.
                    If ffmpeg.atp() Then
                        '/ Success.
                        e.Result = StringTable.aug(-352573601)
                    Else
                        '/ Exit on error.
                        MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352470197) & If(Me.selectedExtension = StringTable.aug(-352578159), New String(CChar(Environment.NewLine), 2) & StringTable.aug(-352470399) & New String(CChar(Environment.NewLine), 2) & StringTable.aug(-352471797), Nothing), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Case ContainerFormatMapper.ContainerFormat.Matroska
                If Me.selectedExtension = StringTable.aug(-352573601) OrElse Me.selectedExtension = StringTable.aug(-352573615) OrElse Me.selectedExtension = StringTable.aug(-352573517) OrElse Me.selectedExtension = StringTable.aug(-352578159) Then
                    '/ Exit if we have already transcoded.
                    If IO.File.Exists(IO.Path.ChangeExtension(Me.FilePath, StringTable.aug(-352573627))) Then
                        e.Result = StringTable.aug(-352573627)
                        Exit Sub
                    End If

                    '/ Start.
                    Me.IsBusy = True
                    worker.ReportProgress(-1)

                    Dim mkvmerge As New Concatenator(Me, worker), preserveStructure As Boolean = False, allInOneFolder As Boolean = False, allInOneFolderPath As String = Nothing
                    ' Here only codes of 2 or more count as failure;
                    ' BwConcatenate_RunWorkerCompleted also treats 1 as an error.
                    If mkvmerge.ass(preserveStructure, allInOneFolder, allInOneFolderPath) >= 2 Then
                        '/ Exit on error.
                        MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352471598), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        '/ Exit on success.
                        e.Result = StringTable.aug(-352573627)
                    End If
                End If
        End Select
    End Sub
    Private Sub BwTranscode_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BwTranscode.ProgressChanged
        '/ Save percent to signify task has finished.
        Me.Progress = e.ProgressPercentage

        ' Below 100 the percentage is passed as a fraction, e.g. 42 becomes 0.42; 100 or more
        ' shows the finished label.
        If e.ProgressPercentage = -1 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352471913)
        ElseIf e.ProgressPercentage < 100 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = String.Format(Functions.cgn, StringTable.aug(-352471818), e.ProgressPercentage / 100)
        Else
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352569885)
        End If

        '/ Clear all sub items after the File column.
        For i As Integer = 2 To Me.SubItems.Count - 1
            ' Media columns are cleared because they describe the file before processing; the
            ' completed handler re-reads media info to fill them again.
            Me.SubItems(i).Text = String.Empty
        Next
    End Sub
    '/ Update GUI to completed state.
    Private Sub BwTranscode_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwTranscode.RunWorkerCompleted
        ' A Nothing result means the output was not produced, so the item keeps its current path.
        If e.Result IsNot Nothing Then
            '/ Change item to output file.
            Call Me.ModifyItemToReflectFileExtension(CStr(e.Result))
        End If

        ' The target was for this transcode: kept, the media read below would start it again,
        ' and again after each failure.
        Me.TranscodeTarget = ContainerFormatMapper.ContainerFormat.Unspecified
        '/ Re-initialize the BwGetMediaInfo BackgroundWorker.
        Me.InitializeBackgroundWorkers()
        ' Cleared only after the new media read has started, so StartTranscode checks the fresh
        ' event.
        Me.IsBusy = False
    End Sub

    '/ Concatenate files.
    Private Sub BwConcatenate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwConcatenate.DoWork
        Dim worker As BackgroundWorker = sender

        '/ Start.
        Me.IsBusy = True
        worker.ReportProgress(-1)

        Dim fc As New Concatenator(Me, worker)
        ' The returned status code (0, 1 or 2) is what BwConcatenate_RunWorkerCompleted acts on.
        e.Result = fc.ass(True, False, Nothing)

        '/ Save to members.
        Me.OutputPath = fc.ass()
        ' Stored after the call so the completed handler's messages describe this run.
        Me.ErrorDetail = fc.ast()
    End Sub
    ''' <summary>
    ''' Unlike the other progress handlers, this one leaves columns 2 onward untouched.
    ''' </summary>
    Private Sub BwConcatenate_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BwConcatenate.ProgressChanged
        '/ Save percent to signify task has finished.
        Me.Progress = e.ProgressPercentage

        If e.ProgressPercentage = -1 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352471837)

            If e.UserState IsNot Nothing Then
                ' UserState is appended only when the reporter supplies one.
                Me.SubItems(1).Text &= StringTable.aug(-352572549) & e.UserState
            End If
        ElseIf e.ProgressPercentage < 100 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = String.Format(Functions.cgn, StringTable.aug(-352471818), e.ProgressPercentage / 100)
        Else
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352569885)
        End If
    End Sub
    '/ Concatination complete.
    Private Sub BwConcatenate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwConcatenate.RunWorkerCompleted
        '/ Save completion.
        Me.IsBusy = False

        Select Case e.Result
            Case 0
                '/ Success.
                Me.InitializeBackgroundWorkers()
            Case 1
                '/ Generic error.
                Me.InitializeBackgroundWorkers()
                '/ Exit on error.
                MessageBox.Show(StringTable.aug(-352471846) & Me.fileToProcessName & StringTable.aug(-352471251) & Me.OutputPath, Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Media info is not re-read on this code, so the error label stays in the File column.
            Case 2
                '/ Folder overwrite error.
                '/ Update listview item for File column.
                Me.SubItems(1).Text = StringTable.aug(-352471265)
                '/ Exit on error.
                MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352471287) & Me.OutputPath & StringTable.aug(-352582451) & Me.ErrorDetail, Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Select
    End Sub

    Private Sub BwMPEG2TSFix_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwMPEG2TSFix.DoWork
        Dim worker As BackgroundWorker = sender

        '/ Mpeg2ts fix.
        Dim fixMpeg2ts As New Mpeg2TsFixer(Me.FilePath, worker)
        fixMpeg2ts.ate(True)
        ' e.Result is never set in this handler, so the completed handler keeps the current path
        ' and only re-reads media info.
        If Not fixMpeg2ts.ate(Nothing, True) Then
            '/ Exit on error.
            MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352472783), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub BwMPEG2TSFix_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BwMPEG2TSFix.ProgressChanged
        '/ Save percent to signify task has finished.
        Me.Progress = e.ProgressPercentage

        If e.ProgressPercentage = -1 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352471913)
        ElseIf e.ProgressPercentage < 100 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = String.Format(Functions.cgn, StringTable.aug(-352471818), e.ProgressPercentage / 100)
        Else
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352569885)
        End If

        '/ Clear all sub items after the File column.
        For i As Integer = 2 To Me.SubItems.Count - 1
            Me.SubItems(i).Text = String.Empty
        Next
    End Sub

    Private Sub BwMPEG2TSFix_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwMPEG2TSFix.RunWorkerCompleted
        If e.Result IsNot Nothing Then
            '/ Change item to output file.
            Call Me.ModifyItemToReflectFileExtension(CStr(e.Result))
        End If
        '/ Re-initialize the BwGetMediaInfo BackgroundWorker.
        Me.InitializeBackgroundWorkers()
        Me.IsBusy = False
    End Sub

    Private Sub BwMPEG4Fix_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwMPEG4Fix.DoWork
        Dim worker As BackgroundWorker = sender

        '/ Mpeg4 fix.
        Dim fixMpeg4 As New Mpeg4Fixer(Me, worker)
        ' e.Result is never set here either, so the item keeps its path after the fix.
        If Not fixMpeg4.atq() Then
            '/ Exit on error.
            MessageBox.Show(StringTable.aug(-352566845) & Me.fileToProcessName & StringTable.aug(-352472783), Application.ProductName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    Private Sub BwMPEG4Fix_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BwMPEG4Fix.ProgressChanged
        '/ Save percent to signify task has finished.
        Me.Progress = e.ProgressPercentage

        If e.ProgressPercentage = -1 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352471913)
        ElseIf e.ProgressPercentage < 100 Then
            '/ Update listview item for File column.
            Me.SubItems(1).Text = String.Format(Functions.cgn, StringTable.aug(-352471818), e.ProgressPercentage / 100)
        Else
            '/ Update listview item for File column.
            Me.SubItems(1).Text = StringTable.aug(-352569885)
        End If

        '/ Clear all sub items after the File column.
        For i As Integer = 2 To Me.SubItems.Count - 1
            Me.SubItems(i).Text = String.Empty
        Next
    End Sub
    Private Sub BwMPEG4Fix_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwMPEG4Fix.RunWorkerCompleted
        If e.Result IsNot Nothing Then
            '/ Change item to output file.
            Call Me.ModifyItemToReflectFileExtension(CStr(e.Result))
        End If
        '/ Re-initialize the BwGetMediaInfo BackgroundWorker.
        Me.InitializeBackgroundWorkers()
        Me.IsBusy = False
    End Sub

    '/ Change File property to output file.
    '/ <param>Output file extension.</param>
    Private Sub ModifyItemToReflectFileExtension(ByVal newExtension As String)
        '/ Update fields and items.
        Me.FilePath = IO.Path.ChangeExtension(Me.FilePath, newExtension)
        ' The extension is stored exactly as passed, which is the form the format checks in
        ' StartTranscode compare against.
        Me.selectedExtension = newExtension
        ' Shows the full file name with extension, unlike the constructor, which uses the matched
        ' name.
        Me.Text = IO.Path.GetFileName(Me.FilePath)
        Me.ToolTipText = Me.FilePath
    End Sub

#Region "Overrides"
        '/ Return path as text.
    Public Overrides Function ToString() As String
        ' Returns the full path, so any text conversion of the item yields the path rather than
        ' the displayed name.
        Return Me.FilePath
    End Function
#End Region

End Class
