Imports System.Reflection
Imports System.Threading
Imports Captvty

''' <summary>
''' Changes the working folder, so it runs alone.
''' </summary>
<CollectionDefinition("Working folder", DisableParallelization:=True)>
Public Class WorkingFolderCollection
End Class

<Collection("Working folder")>
Public Class ConversionTests
    Inherits WindowTest

    ''' <summary>
    ''' A one-second file made from ffmpeg's test sources, with audioStreams audio streams.
    ''' </summary>
    Private Shared Function MakeMedia(file As String, audioStreams As Integer) As String
        Dim inputs As String = String.Concat(Enumerable.Range(0, audioStreams).Select(Function(n) " -f lavfi -i sine=frequency=" & (440 + n * 100) & ":duration=1"))
        Dim maps As String = " -map 0:v" & String.Concat(Enumerable.Range(1, audioStreams).Select(Function(n) " -map " & n & ":a"))
        Run("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=duration=1:size=160x120:rate=10" & inputs & maps & " -c:v mpeg2video -c:a mp2 """ & file & """")
        Return file
    End Function

    Private Shared Sub Run(program As String, arguments As String)
        Using p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    Private Shared Function Streams(file As String, kind As StreamKind) As Integer
        Dim reader As New MediaInfoReader
        If reader.asv(file) <> 1 Then Return -1
        Return reader.asv(kind, UInteger.MaxValue)
    End Function

    Private Shared Sub Click(link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(Nothing)})
    End Sub

    ''' <summary>
    ''' Adds a file to the conversion list as the add link does, and waits for its media information.
    ''' </summary>
    Private Shared Function Add(window As Main, file As String) As TranscodeListViewItem
        window.transcodeListView.AddFiles({file}, True)
        Dim item As TranscodeListViewItem = window.transcodeListView.Items.Cast(Of TranscodeListViewItem)().Single(Function(i) i.FilePath = file)
        Assert.True(ProgrammeListingTests.WaitFor(Function() item.AudioTracks.Count > 0), file & " exists=" & IO.File.Exists(file) & " " & String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text)))
        ProgrammeListingTests.WaitFor(Function() False, 500)
        Return item
    End Function

    <Fact>
    Public Sub FilesAreConvertedToMp4MergedAndRepaired()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim oldFolder As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        ' The converter is reached through its AppConfig path, relative to the working folder.
        Run("sh", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "link-tools.sh") & """")
        Dim window As New Main()
        Try
            window.Show()
            window.mainTabControl.SelectedTab = window.conversionTab
            Dim first As String = MakeMedia(Path.Combine(folder, "first.ts"), 1)
            Dim second As String = MakeMedia(Path.Combine(folder, "second.ts"), 1)

            ' The conversion is asked for at once, while the file's media is still read. A click
            ' that waits on this thread for the read's end is freed from outside, and fails.
            window.transcodeListView.AddFiles({first}, True)
            Dim item As TranscodeListViewItem = window.transcodeListView.Items.Cast(Of TranscodeListViewItem)().Single()
            Dim complete As ManualResetEvent = DirectCast(GetType(TranscodeListViewItem).GetField("complete", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(item), ManualResetEvent)
            Dim hung As Boolean
            Using rescue As New Threading.Timer(Sub(state)
                                                    hung = True
                                                    complete.Set()
                                                End Sub, Nothing, 20000, Timeout.Infinite)
                Click(window.toMp4Link)
            End Using
            Assert.False(hung)
            Dim mp4 As String = Path.ChangeExtension(first, StringTable.aug(-352573601))
            Assert.True(ProgrammeListingTests.WaitFor(Function() item.FilePath = mp4 AndAlso item.Progress = 100, 60000), item.FilePath & " " & item.Progress & " " & String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text)))
            Assert.Equal(1, Streams(mp4, StreamKind.Video))
            Assert.Equal(1, Streams(mp4, StreamKind.Audio))

            ' The merge link asks for the output file; the test answers its dialog.
            Dim broken As String = MakeMedia(Path.Combine(folder, "broken.ts"), 1)
            Dim secondItem As TranscodeListViewItem = Add(window, second)
            item = Add(window, broken)
            secondItem.Selected = True
            Dim mergedPath As String = Path.Combine(folder, "merged.mkv")
            Dim answer As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler answer.Tick, Sub()
                                        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot window AndAlso f.AcceptButton IsNot Nothing)
                                        If dialog Is Nothing Then Return
                                        answer.Stop()
                                        dialog.Controls.OfType(Of ComboBox)().Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = mergedPath
                                        DirectCast(dialog.AcceptButton, Button).PerformClick()
                                    End Sub
            answer.Start()
            Click(window.mergeLink)
            Dim merged As TranscodeListViewItem = window.transcodeListView.Items.Cast(Of TranscodeListViewItem)().Single(Function(i) i.Tags IsNot Nothing)
            Assert.True(ProgrammeListingTests.WaitFor(Function() merged.Progress = 100 AndAlso IO.File.Exists(merged.FilePath), 60000), merged.FilePath & " " & merged.Progress & " " & String.Join("|", merged.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text)))
            Assert.Equal(mergedPath, merged.FilePath)
            Dim reader As New MediaInfoReader
            reader.asv(mergedPath)
            Assert.InRange(CDbl(reader.asv(StreamKind.General, 0, "Duration", InfoFormat.Text, InfoFormat.Name)), 1900, 2100)

            item.StartMpeg2TsFix()
            Assert.True(ProgrammeListingTests.WaitFor(Function() item.Progress = 100 AndAlso Not item.IsBusy, 60000), item.Progress & " " & item.IsBusy & " " & String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text)))
            Assert.Equal(1, Streams(broken, StreamKind.Video))
        Finally
            window.Close()
            AppConfig.SetIsClosing(False)
            Environment.CurrentDirectory = oldFolder
        End Try
    End Sub

    <Fact>
    Public Sub DownloadQueuedForAConversionThatGivesNoFileIsNotConvertedAgainAndAgain()
        Dim file As String = MakeMedia(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ts"), 1)
        Using window As New Main()
            ' Under the stand-in's texts, no file has an extension that the conversion to MKV takes.
            window.DownloadCompleted(file, False, ContainerFormatMapper.ContainerFormat.Matroska)
            Dim item As TranscodeListViewItem = window.transcodeListView.Items.Cast(Of TranscodeListViewItem)().Single()
            Assert.True(ProgrammeListingTests.WaitFor(Function() item.TranscodeTarget = ContainerFormatMapper.ContainerFormat.Unspecified))
        End Using
    End Sub

    <Fact>
    Public Sub AudioTracksAreTheAudioStreamsAndSubtitlesTheTextOnes()
        Dim file As String = MakeMedia(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ts"), 2)
        Using window As New Main()
            Dim item As TranscodeListViewItem = Add(window, file)
            Assert.Equal(2, item.AudioTracks.Count)
            Assert.Equal(0, item.SubtitleTracks.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FilesOfTwoGigabytesAndMoreAreTaken()
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ts")
        MakeMedia(file, 1)
        Using stream As New FileStream(file, FileMode.Open)
            stream.SetLength(2200000000L)
        End Using
        Try
            Dim item As New TranscodeListViewItem(file, False, ContainerFormatMapper.ContainerFormat.Unspecified)
            Dim started As Task = Task.Run(Sub() item.StartTranscode(ContainerFormatMapper.ContainerFormat.Unspecified))
            Assert.True(started.Wait(10000))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
