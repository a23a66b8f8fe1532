' Turns subtitle text into SubtitleCue objects with millisecond times. ProcessData splits the text
' into blank-line separated fragments. Parse reads each fragment's first timing line through
' ConvertTimeStamp and ParseTimestamp and collects the lines after it as cue text. Parse throws
' when there are no fragments or no cue ends up with both timing and text.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace StreamProviders
    Public NotInheritable Class VttParser
        ''' <summary>
        ''' A line is a timing line only when splitting on these separators leaves exactly two
        ''' pieces.
        ''' </summary>
        Private ReadOnly _vttKeyValueSeparator As String() = {TextResources.aug(-352464580), TextResources.aug(-352464598), TextResources.aug(-352464624)}

        Public Function Parse(vttContents As String) As List(Of SubtitleCue)
            Dim reader = New StringReader(vttContents)
            Dim result As New List(Of SubtitleCue)
            Dim fragments As List(Of String) = ProcessData(reader).ToList()

            If Not fragments.IsFilled() Then
                Throw New FormatException(TextResources.aug(-352464537))
            End If

            For Each fragment As String In fragments
                ' Fragments were built with AppendLine, which writes Environment.NewLine, so
                ' splitting on it recovers their lines.
                Dim lines As List(Of String) = fragment.Split({Environment.NewLine},
                                                              StringSplitOptions.None _
                                                              ).Select(Function(line) line.Trim()) _
                                                               .Where(Function(line) Not [String].IsNullOrEmpty(line)
                                                                      ).ToList()
                Dim cue = New SubtitleCue()

                For Each line As String In lines
                    Dim startTime As Integer, endTime As Integer

                    ' Until a timing line makes Start or End nonzero, each line is only tried as
                    ' timing, so an identifier line before it is discarded.
                    If cue.Start = 0 AndAlso cue.[End] = 0 Then
                        If ConvertTimeStamp(line, startTime, endTime) Then
                            cue.Start = startTime
                            cue.[End] = endTime
                        End If
                    Else
                        cue.Text.Add(line)
                    End If
                Next

                If cue.Start <> 0 OrElse cue.[End] <> 0 Then
                    If cue.Text.IsFilled() Then
                        result.Add(cue)
                    End If
                End If
            Next

            If result.IsFilled() Then
                Return result
            Else
                Throw New ArgumentException(TextResources.aug(-352464615))
            End If
        End Function

        Private Shared Function ProcessData(reader As TextReader) As IEnumerable(Of String)
            Dim result As New List(Of String)()
            Dim line As String
            Dim fragment As New StringBuilder()

            ' A line that is empty after trimming closes the fragment, so consecutive blank lines
            ' never add an empty fragment.
            Do While Functions.cgs(line, reader.ReadLine()) IsNot Nothing
                If [String].IsNullOrEmpty(line.Trim()) Then
                    Dim completed As String = fragment.ToString().TrimEnd()

                    If Not [String].IsNullOrEmpty(completed) Then
                        result.Add(completed)
                    End If

                    ' start the next fragment
                    fragment = New StringBuilder()
                Else
                    ' append this line
                    fragment.AppendLine(line)
                End If
            Loop

            ' The final fragment has no blank line after it and is kept untrimmed; Parse trims
            ' each line anyway.
            If fragment.Length > 0 Then
                result.Add(fragment.ToString())
            End If

            Return result
        End Function

        Private Function ConvertTimeStamp(line As String, ByRef startTime As Integer, ByRef endTime As Integer) As Boolean
            Dim timeStamps As String() = line.Split(_vttKeyValueSeparator, StringSplitOptions.None)

            ' No separator or more than one leaves a count other than two, and both outputs become
            ' -1.
            If timeStamps.Length <> 2 Then
                startTime = -1
                endTime = -1
                Return False
            End If

            startTime = ParseTimestamp(timeStamps(0)) 'milliseconds
            endTime = ParseTimestamp(timeStamps(1)) 'milliseconds

            Return True
        End Function

        Private Shared Function ParseTimestamp(timestamp As String) As Integer
            Dim time As String = [String].Empty

            Dim matchHours As Match = Regex.Match(timestamp, TextResources.aug(-352464462))

            ' The second pattern is tried only when the first fails, and its match gets a prefix
            ' before parsing.
            If matchHours.Success Then
                time = matchHours.Value
            Else
                Dim matchMinutes As Match = Regex.Match(timestamp, TextResources.aug(-352464492))

                If matchMinutes.Success Then
                    time = TextResources.aug(-352464393) + matchMinutes.Value
                End If
            End If

            If Not [String].IsNullOrEmpty(time) Then
                ' A comma becomes a period so TimeSpan can read it: 00:00:01,500 becomes
                ' 00:00:01.500, which is 1500 ms, with fractions of a millisecond truncated.
                time = time.Replace(","c, "."c)
                Dim parsedValue As TimeSpan

                If TimeSpan.TryParse(time, parsedValue) Then
                    Return CInt(Math.Truncate(parsedValue.TotalMilliseconds))
                End If
            End If

            ' -1 means that neither pattern matched or that the matched text did not parse.
            Return -1
        End Function
    End Class

End Namespace
