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

    <Fact>
    Public Sub MediaIsReadAndConvertedToMpeg4()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim oldFolder As String = Environment.CurrentDirectory
        Try
            Dim source As String = Path.Combine(folder, "x.ts")
            If Run("ffmpeg", "-nostdin -v error -f lavfi -i testsrc=duration=1:size=160x120:rate=10 -f lavfi -i sine=duration=1 -c:v libx264 -c:a aac """ & source & """") <> 0 Then
                Run("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=duration=1:size=160x120:rate=10 -f lavfi -i sine=duration=1 -c:v mpeg2video -c:a mp2 """ & source & """")
            End If

            Dim reader As New MediaInfoReader
            Assert.Equal(1, reader.asv(source))
            Assert.Equal("MPEG-TS", reader.asv(StreamKind.General, 0, "Format", InfoFormat.Text, InfoFormat.Name))
            Assert.Equal(1, reader.asv(StreamKind.Video, UInteger.MaxValue))
            Assert.Equal(1, reader.asv(StreamKind.Audio, UInteger.MaxValue))
            Assert.Equal("160", reader.asv(StreamKind.Video, 0, "Width", InfoFormat.Text, InfoFormat.Name))

            ' The converter is reached through its AppConfig path, relative to the working folder.
            Environment.CurrentDirectory = folder
            Directory.CreateDirectory(Path.GetDirectoryName(AppConfig.StoreFolderPath3))
            Assert.Equal(0, Run("ln", "-s -- """ & FindOnPath("ffmpeg") & """ """ & AppConfig.StoreFolderPath3 & """"))

            ' Started from a thread without a synchronization context, so the item's workers
            ' raise their events on the thread pool.
            Dim item As TranscodeListViewItem = Task.Run(Function() New TranscodeListViewItem(source, ContainerFormatMapper.ContainerFormat.MPEG4)).Result
            Dim output As String = Path.ChangeExtension(source, StringTable.aug(-352573601))
            Dim deadline As Date = Date.Now.AddSeconds(60)
            Do Until (item.FilePath = output AndAlso item.Progress = 100) OrElse Date.Now > deadline
                Thread.Sleep(100)
            Loop

            Assert.Equal(output, item.FilePath)
            Assert.True(File.Exists(output))
            Dim converted As New MediaInfoReader
            Assert.Equal(1, converted.asv(output))
            Assert.Equal("MPEG-4", converted.asv(StreamKind.General, 0, "Format", InfoFormat.Text, InfoFormat.Name))
            Assert.Equal(1, converted.asv(StreamKind.Audio, UInteger.MaxValue))
        Finally
            Environment.CurrentDirectory = oldFolder
            Directory.Delete(folder, True)
        End Try
    End Sub

    Private Shared Function Run(program As String, arguments As String) As Integer
        Using p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False})
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Private Shared Function FindOnPath(program As String) As String
        Return Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator).Select(Function(f) Path.Combine(f, program)).First(Function(f) File.Exists(f))
    End Function

End Class
