Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Rewrites a queued file as MPEG-4 with the converter (AppConfig.StoreFolderPath3), copying its
''' streams, and reports the share done through the item's worker.
''' </summary>
Public NotInheritable Class Mpeg4Fixer

    Private ReadOnly item As TranscodeListViewItem
    Private ReadOnly worker As BackgroundWorker

    Public Sub New(ByVal item As TranscodeListViewItem, ByVal worker As BackgroundWorker)
        Me.item = item
        Me.worker = worker
    End Sub

    ''' <summary>
    ''' Writes the item's file beside it with the MPEG-4 extension; False when the converter
    ''' failed, and then no output is left behind.
    ''' </summary>
    Public Function atp() As Boolean
        Dim outputPath As String = Path.ChangeExtension(Me.item.FilePath, StringTable.aug(-352573601))
        If Run(AppConfig.StoreFolderPath3, String.Empty, Me.item.FilePath, "-map 0:v? -map 0:a? -c copy -f mp4", outputPath, Me.item.Duration, Me.worker) Then Return True
        If File.Exists(outputPath) Then File.Delete(outputPath)
        Return False
    End Function

    ''' <summary>
    ''' Rewrites the item's MPEG-4 file in place, which rebuilds its index; the file is left as it
    ''' was when the converter failed.
    ''' </summary>
    Public Function atq() As Boolean
        Dim fixedPath As String = Me.item.FilePath & ".tmp"
        Me.worker.ReportProgress(-1)
        If Run(AppConfig.StoreFolderPath3, String.Empty, Me.item.FilePath, "-map 0 -c copy -f mp4 -movflags +faststart", fixedPath, Me.item.Duration, Me.worker) Then
            File.Delete(Me.item.FilePath)
            File.Move(fixedPath, Me.item.FilePath)
            Return True
        End If
        If File.Exists(fixedPath) Then File.Delete(fixedPath)
        Return False
    End Function

    ''' <summary>
    ''' Runs an ffmpeg-style program from input to output and waits for it; reports 0 to 99 from
    ''' its progress lines against the duration (read from its log when Zero), then 100 when it
    ''' ended without error.
    ''' </summary>
    Friend Shared Function Run(ByVal program As String, ByVal inputOptions As String, ByVal inputPath As String, ByVal outputOptions As String, ByVal outputPath As String, ByVal duration As TimeSpan, ByVal worker As BackgroundWorker) As Boolean
        Dim psi As New ProcessStartInfo(program)
        psi.Arguments = "-nostdin -y -hide_banner " & inputOptions & " -i """ & inputPath & """ " & outputOptions & " -progress pipe:1 -nostats """ & outputPath & """"
        psi.CreateNoWindow = True
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True

        Dim totalTicks As Long = duration.Ticks
        Using converter As New Process With {.StartInfo = psi}
            AddHandler converter.ErrorDataReceived,
                Sub(sender As Object, e As DataReceivedEventArgs)
                    Dim m As Match = Regex.Match(If(e.Data, String.Empty), "Duration: (\d+:\d\d:\d\d(?:\.\d+)?)")
                    If m.Success AndAlso Threading.Interlocked.Read(totalTicks) = 0 Then
                        Threading.Interlocked.Exchange(totalTicks, TimeSpan.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture).Ticks)
                    End If
                End Sub
            Try
                converter.Start()
            Catch ex As Win32Exception
                Return False
            End Try
            converter.BeginErrorReadLine()

            Dim lastPercent As Integer = -1
            Dim line As String = converter.StandardOutput.ReadLine()
            Do While line IsNot Nothing
                Dim m As Match = Regex.Match(line, "^out_time=(\d+:\d\d:\d\d(?:\.\d+)?)$")
                Dim total As Long = Threading.Interlocked.Read(totalTicks)
                If m.Success AndAlso total > 0 Then
                    Dim percent As Integer = CInt(Math.Min(99, TimeSpan.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture).Ticks * 100 \ total))
                    If percent <> lastPercent Then
                        worker.ReportProgress(percent)
                        lastPercent = percent
                    End If
                End If
                line = converter.StandardOutput.ReadLine()
            Loop
            converter.WaitForExit()
            If converter.ExitCode <> 0 Then Return False
        End Using

        worker.ReportProgress(100)
        Return True
    End Function

End Class
