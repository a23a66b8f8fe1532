Namespace StreamProviders

    ''' <summary>
    ''' The programme service of the public channels: its API address, the site its links are
    ''' relative to, and the captions of a video.
    ''' </summary>
    Public NotInheritable Class FranceTelevisions

        ' The addresses are hidden in the original and the tree holds no value for them: the listing
        ' then fails its fetch and takes its error path, and no captions are fetched.
        Public Shared ReadOnly ApiBaseUrl As String = Nothing
        Public Shared ReadOnly SiteBaseUri As Uri = If(ApiBaseUrl Is Nothing, Nothing, New Uri(ApiBaseUrl))
        Private Shared ReadOnly CaptionsUrlFormat As String = Nothing

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Fetches the WebVTT captions of the video and saves them as SubRip beside the output file
        ''' (outputPath without extension, plus ".srt").
        ''' </summary>
        Public Shared Sub SetUsernameUNO(videoId As Integer, outputPath As String)
            If String.IsNullOrEmpty(CaptionsUrlFormat) Then Return
            Dim vtt As String = Functions.cgs(String.Format(Globalization.CultureInfo.InvariantCulture, CaptionsUrlFormat, videoId), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Text.Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
            If String.IsNullOrEmpty(vtt) Then Return
            Dim srt As New Text.StringBuilder()
            Dim number As Integer = 0
            For Each cue As SubtitleCue In New VttParser().Parse(vtt)
                number += 1
                srt.AppendLine(number.ToString(Globalization.CultureInfo.InvariantCulture))
                srt.AppendLine(SrtTime(cue.Start) & " --> " & SrtTime(cue.[End]))
                For Each line As String In cue.Text
                    srt.AppendLine(line)
                Next
                srt.AppendLine()
            Next
            IO.File.WriteAllText(outputPath & ".srt", srt.ToString(), Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Milliseconds as hh:mm:ss,fff.
        ''' </summary>
        Private Shared Function SrtTime(milliseconds As Integer) As String
            Dim time As TimeSpan = TimeSpan.FromMilliseconds(Math.Max(milliseconds, 0))
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:00}:{1:00}:{2:00},{3:000}", Math.Floor(time.TotalHours), time.Minutes, time.Seconds, time.Milliseconds)
        End Function

    End Class

End Namespace
