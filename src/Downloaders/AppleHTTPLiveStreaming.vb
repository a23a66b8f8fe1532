' Downloads an HLS stream: it fetches a playlist, picks one variant from a master list, collects
' segment URLs, then downloads, decrypts and writes the segments in order. RunDownload drives the
' whole path and hands each segment to DownloadOrdered, which retries DownloadData and then either
' appends to the output file or pipes the segment to a player process. In file mode, a 188-byte
' marker packet holding the last written segment index sits at the file's end. GetMpegTsOffset
' reads that marker so an interrupted download resumes after it. StartWatching must set the
' process and the watch flag before RunDownload runs, because every later step branches on _watch.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Downloaders

    Public NotInheritable Class AppleHTTPLiveStreaming

        Protected Friend Referer As String
        ''' <summary>
        ''' Set by the constructor for one particular host. It switches to a different user agent,
        ''' drops the session header and makes requests pass "1" as _iFrameRParam.
        ''' </summary>
        Private _isVariant As Boolean
        ''' <summary>
        ''' Gets the path to playlist file containing segment files.
        ''' </summary>
        Private Path As String
        Private _ip As IPAddress
        Private _iFrameRParam As String
        ''' <summary>
        ''' Segment URLs in playback order. DownloadOrdered and DownloadData use positions in this
        ''' list (1-based) as segment indices for the IV, the marker packet and progress.
        ''' </summary>
        Private _files As New List(Of String)
        Private _cookies As New CookieContainer
        ''' <summary>
        ''' Key bytes fetched for the current #EXT-X-KEY tag. When this is Nothing, DownloadData
        ''' writes segments unchanged.
        ''' </summary>
        Private _key As Byte()
        ''' <summary>
        ''' The key tag's IV; without one, each segment's media sequence number is its IV.
        ''' </summary>
        Private _keyIV As Byte()
        ''' <summary>
        ''' Value of #EXT-X-MEDIA-SEQUENCE; DecryptSegment adds the segment index to it to build the
        ''' default IV.
        ''' </summary>
        Private _mediaSequence As Long
        Private _outputPath As String
        Private _hasFinished As Boolean
        Private _clProcess As Process
        Private _writer As Thread
        Private _watch As Boolean
        ''' <summary>
        ''' Opened without truncation, so bytes from an earlier run stay in place and their trailing
        ''' marker can be read back for resuming.
        ''' </summary>
        Private _outFile As FileStream
        ''' <summary>
        ''' True once a master playlist was followed. Progress is then measured against the size
        ''' estimated from bandwidth instead of the segment count.
        ''' </summary>
        Private _muxes As Boolean
        ''' <summary>
        ''' Estimated total size, bytes downloaded so far, and the byte count at the last speed
        ''' sample (not a rate).
        ''' </summary>
        Private _liveStreamSize, _currentStreamSize, _bytesPerSec As Long
        ''' <summary>
        ''' Progress strings sent with ReportProgress: slot 3 is bytes so far, 4 is speed, 5 is time
        ''' left and 6 is the estimated total.
        ''' </summary>
        Private _dlInfo As String() = New String(6) {}
        ''' <summary>
        ''' Set when RunDownload ends early or StopDownload stops without aborting. StopDownload
        ''' with abort waits on it.
        ''' </summary>
        Private _parseWatch As New ManualResetEventSlim(False)
        ''' <summary>
        ''' One upper-case GUID per instance, sent as X-Playback-Session-Id on every request so that
        ''' all requests belong to one playback session.
        ''' </summary>
        Private _sessionGuid As String
        Private parser As New TransportStreamState
        ''' <summary>
        ''' Text after "#" in the URL. It names the BANDWIDTH value to pick from a master playlist
        ''' instead of the highest one.
        ''' </summary>
        Private _variantString As String

        ''' <summary>
        ''' Creates an instance of AppleHTTPLiveStreaming and assigns it an IP address.
        ''' </summary>
        ''' <param name="url">URL to playlist file containing segment files.</param>
        ''' <param name="ip">IP address to send the ClientIP header.</param>
        Public Sub New(url As String, ip As IPAddress)
            ' Passes no output path, so this form is only useful where nothing is written to a
            ' file.
            Me.New(url, Nothing, ip, Nothing)
        End Sub

        ''' <summary>
        ''' Creates an instance of AppleHTTPLiveStreaming.
        ''' </summary>
        ''' <param name="url">URL to playlist file containing segment files.</param>
        Public Sub New(url As String, outputPath As String, ip As IPAddress, Optional cookieJar As CookieContainer = Nothing)
            Path = url
            If Path.Contains("#") Then
                _variantString = Path.Substring(Path.IndexOf("#", StringComparison.Ordinal) + 1)
                Path = Path.Substring(0, Path.IndexOf("#", StringComparison.Ordinal))
            End If
            _outputPath = outputPath
            _ip = ip
            _sessionGuid = Guid.NewGuid.ToString.ToUpper
            If cookieJar IsNot Nothing Then _cookies = cookieJar
            If Path.Contains("io.bilibili.com") Then
                _isVariant = True
                _iFrameRParam = "1"
            End If
        End Sub

        ''' <summary>
        ''' Variant mode uses its own agent string; every other request uses the configured server
        ''' address.
        ''' </summary>
        Public Function GetUserAgent() As String
            If Not _isVariant Then
                Return AppConfig.ServerAddress
            Else
                Return "AHLSVar"
            End If
        End Function

        ''' <summary>
        ''' Returning Nothing in variant mode means Functions.Download gets no extra headers, so the
        ''' session id is not sent.
        ''' </summary>
        Public Function GetHeaders() As Dictionary(Of String, String)
            If Not _isVariant Then
                Return New Dictionary(Of String, String) From {{"X-Playback-Session-Id", _sessionGuid}}
            Else
                Return Nothing
            End If
        End Function

        Public Function GetOutputPath() As String
            Return _outputPath
        End Function

        Public Function HasFinished() As Boolean
            Return _hasFinished
        End Function

        ''' <summary>
        ''' Checks if the URL is working.
        ''' </summary>
        Public Function ProbePlaylist(validateStream As Boolean) As Boolean
            ' Every request failure or parse error falls through to the final Return False.
            Try
                Dim request = DirectCast(WebRequest.Create(Path), HttpWebRequest)
                request.UserAgent = AppConfig.ServerAddress
                request.Headers.Add("X-Playback-Session-Id", _sessionGuid)
                If _ip IsNot Nothing Then request.Headers.Add("ClientIP", _ip.ToString)
                Dim response As String
                Using answer As WebResponse = request.GetResponse()
                    response = New StreamReader(answer.GetResponseStream).ReadToEnd()
                End Using

                ' With validation, each variant playlist listed after an #EXT-X-STREAM-INF line is
                ' fetched, and its #EXT-X-ENDLIST count is compared with the first non-zero count
                ' seen. A difference above 5 rejects the stream.
                If validateStream Then
                    Dim rCount = 0
                    Using sr As New StringReader(response)
                        Dim line As String = sr.ReadLine
                        While line IsNot Nothing
                            If String.IsNullOrWhiteSpace(line) Then
                                line = sr.ReadLine
                                Continue While
                            End If

                            If line.Contains("#EXT-X-STREAM-INF") Then
                                line = sr.ReadLine
                                If line IsNot Nothing Then
                                    ' The line after a stream tag is its URI, which is resolved
                                    ' against the master playlist URL because it may be relative.
                                    Dim requestVariant = DirectCast(WebRequest.Create(New Uri(New Uri(Path), line.Trim())), HttpWebRequest)
                                    requestVariant.UserAgent = AppConfig.ServerAddress
                                    requestVariant.Headers.Add("X-Playback-Session-Id", _sessionGuid)
                                    If _ip IsNot Nothing Then requestVariant.Headers.Add("ClientIP", _ip.ToString)
                                    Dim responseVariant As String
                                    Using answer As WebResponse = requestVariant.GetResponse()
                                        responseVariant = New StreamReader(answer.GetResponseStream).ReadToEnd()
                                    End Using
                                    Dim rVarCount = Regex.Matches(responseVariant, "#EXT-X-ENDLIST", RegexOptions.IgnoreCase).Count
                                    If rCount = 0 Then
                                        rCount = rVarCount
                                    Else
                                        If Math.Abs(rVarCount - rCount) > 0 Then
                                            If Math.Abs(rVarCount - rCount) > 5 Then Return False
                                        End If
                                    End If
                                End If
                            End If
                            line = sr.ReadLine
                        End While
                    End Using
                    Return True
                End If

                ' Without validation, only a finished playlist (one with #EXT-X-ENDLIST) counts as
                ' working.
                Return response.Contains("#EXT-X-ENDLIST")
            Catch ex As Exception
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Watch mode: segments go to the given process's standard input instead of a file, and no
        ''' worker reports progress.
        ''' </summary>
        Public Sub StartWatching(ffmpegProcess As Process, window As Form, savePath As String, useFFY As Boolean)
            _clProcess = ffmpegProcess
            _watch = True
            RunDownload(Nothing, window, savePath)
        End Sub

        Public Function RunDownload(senderWorker As DownloadWorker2, window As Form, savePath As String) As DownloadListViewItem.DownloadState
            Dim br As Integer
            Dim lastDuration As Integer
            ' A Path holding this marker is read as XML, and the text of its HLSstream element
            ' becomes the real playlist URL. If it can't be parsed, the result is
            ' ConnectionFailed.
            If Path.Contains("-EXT-X-KEY:METHOD=AES-128") Then
                Try
                    Using reader = System.Xml.XmlReader.Create(Path, New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Ignore})
                        Path = New System.Xml.XPath.XPathDocument(reader).CreateNavigator.SelectSingleNode("HLSstream").Value
                    End Using
                Catch
                    Return DownloadListViewItem.DownloadState.ConnectionFailed
                End Try
            End If

            Dim strA = Functions.Download(Path, _cookies, Nothing, Nothing, Nothing, Nothing, True, _iFrameRParam, GetHeaders(), Nothing, False, 0, False, False, _ip, GetUserAgent())

            ' An empty reply means the connection failed, except for one host, where it is
            ' reported as DRM and a tip is shown on the window's UI thread.
            If String.IsNullOrEmpty(strA) Then
                If New Uri(Path).Host.EndsWith("kmp3.ru") Then
                    window.Invoke(New SimpleCallback(Sub() Functions.UIShowWrongSourceTip(False)))
                    Return DownloadListViewItem.DownloadState.DRM
                End If
                Return DownloadListViewItem.DownloadState.ConnectionFailed
            End If
            ' For another host, a reply carrying these error texts is also treated as protected
            ' content rather than a playlist.
            If New Uri(Path).Host.EndsWith("drpl.ru") AndAlso (strA.Contains("ERROR: ACCESS DENIED") Or strA.Contains("Not Found The requested URL")) Then
                window.Invoke(New SimpleCallback(Sub() Functions.UIShowWrongSourceTip(False)))
                Return DownloadListViewItem.DownloadState.DRM
            End If

            Dim m3L As String = Path, m3Cont As String = strA
            ' Picks one variant. An exact match with the bandwidth from the URL fragment wins at
            ' once; otherwise the highest BANDWIDTH is kept. For entries 800000, 2400000 and
            ' 1200000, br ends at 2400000 with that entry's URI in m3L.
            If strA.Contains("#EXT-X-STREAM-INF") Then 'multi-level m3u8
                _muxes = True
                Using sr As New StringReader(strA)
                    Dim line As String = sr.ReadLine
                    Do Until line Is Nothing
                        If String.IsNullOrWhiteSpace(line) = False Then
                            If line.Contains("#EXT-X-STREAM-INF") Then
                                Dim vbr As Integer
                                If Integer.TryParse(Regex.Match(line, "BANDWIDTH=(\d+)").Groups(1).Value, vbr) Then
                                    If _variantString IsNot Nothing AndAlso vbr = _variantString Then
                                        br = vbr
                                        line = sr.ReadLine
                                        m3L = line.Trim()
                                        Exit Do
                                    End If
                                    If vbr > br Then
                                        br = vbr
                                        line = sr.ReadLine
                                        If line IsNot Nothing Then m3L = line.Trim()
                                    Else
                                        ' A lower bandwidth still consumes its URI line, so that
                                        ' line is not read as a tag.
                                        sr.ReadLine()
                                    End If
                                End If
                            End If
                        End If
                        line = sr.ReadLine
                    Loop
                End Using
                ' The chosen URI may be relative, so it is resolved against the master URL. m3L
                ' then serves as the base for keys and segments.
                m3L = New Uri(New Uri(Path), m3L).ToString
                m3Cont = Functions.Download(m3L, _cookies, Nothing, Nothing, Nothing, Nothing, True, _iFrameRParam, GetHeaders(), Nothing, False, 0, False, False, _ip, GetUserAgent())
                If String.IsNullOrEmpty(m3Cont) Then Return DownloadListViewItem.DownloadState.ConnectionFailed
            End If

            Dim duration = 0
            _files.Clear()
            ' A list without #EXT-X-ENDLIST is live. Only its first two segments fix a name
            ' pattern, and later ones are probed by number.
            Dim isListFinished = m3Cont.Contains("#EXT-X-ENDLIST")
            Dim fileMask As String = Nothing
            ' If the first key tag comes after the first segment entry, ReorderSegments moves key
            ' lines to the top, so the key is loaded before any segment is listed. IndexOf returns
            ' -1 when there is no key tag, so the test is false then.
            If m3Cont.IndexOf("#EXT-X-KEY", StringComparison.Ordinal) > m3Cont.IndexOf("#EXTINF", StringComparison.Ordinal) Then
                m3Cont = ReorderSegments(m3Cont)
            End If
            Using sr As New StringReader(m3Cont)
                Dim line As String = sr.ReadLine
                Do Until line Is Nothing
                    If String.IsNullOrWhiteSpace(line) = False Then
                        line = line.Trim()
                        If line.StartsWith("#EXT-X-KEY") Then
                            ' A key delivered this way can't be fetched as plain bytes, so parsing
                            ' stops and only the segments listed before it are kept.
                            If line.IndexOf("com.apple.streamingkeydelivery", 0, StringComparison.OrdinalIgnoreCase) > -1 Then
                                Exit Do
                            End If
                            ' Each key tag replaces the previous key and IV, so a METHOD=NONE tag
                            ' leaves later segments unencrypted.
                            _key = Nothing
                            _keyIV = Nothing
                            If Regex.IsMatch(line, "METHOD=NONE", RegexOptions.IgnoreCase) Then
                                line = sr.ReadLine
                                Continue Do
                            End If
                            Dim ivText As String = Regex.Match(line, "IV=0[xX]([0-9A-Fa-f]+)").Groups(1).Value
                            If ivText <> String.Empty Then
                                ' Pads the hex IV to 32 digits, and each pair becomes one byte.
                                ' "IV=0x1A" gives 15 zero bytes followed by 0x1A.
                                ivText = ivText.PadLeft(32, "0"c)
                                _keyIV = Enumerable.Range(0, 16).Select(Function(n) Convert.ToByte(ivText.Substring(n * 2, 2), 16)).ToArray()
                            End If
                            Dim keyurl = Regex.Match(line, "URI=""(.*?)""").Groups(1).Value
                            ' Key URIs are resolved against the variant playlist, not the master
                            ' one.
                            keyurl = New Uri(New Uri(m3L), keyurl).ToString
                            Try
                                Using wc As New CookieWebClient(_cookies, GetUserAgent(), _ip)
                                    If Not _isVariant Then wc.Headers.Add("X-Playback-Session-Id", _sessionGuid)
                                    _key = wc.DownloadData(keyurl)
                                End Using
                            Catch
                                ' Without its key no segment after this tag can be read.
                                Return DownloadListViewItem.DownloadState.ConnectionFailed
                            End Try
                        ElseIf line.StartsWith("#EXT-X-MEDIA-SEQUENCE:") Then
                            ' Skips the 22 characters of "#EXT-X-MEDIA-SEQUENCE:". An unparsable
                            ' value leaves _mediaSequence at 0.
                            Long.TryParse(line.Substring(22), _mediaSequence)
                        ElseIf line.StartsWith("#EXT-X-ENDLIST") Then
                            Exit Do
                        ElseIf line.StartsWith("#EXTINF") Then
                            Dim fDur As Integer
                            ' Skips the 8 characters of "#EXTINF:" and takes the text before the
                            ' comma. The Single result is copied back into the Integer, so "9.009"
                            ' counts as 9 seconds.
                            If Single.TryParse(line.Substring(8).Split(","c)(0), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, fDur) Then
                                If fDur > -1 Then
                                    lastDuration = fDur
                                    duration += fDur
                                    line = sr.ReadLine
                                    If line IsNot Nothing Then
                                        Dim tsUrl = line.Trim()
                                        tsUrl = New Uri(New Uri(m3L), tsUrl).ToString
                                        ' Finished lists keep every segment. Live lists keep the
                                        ' first two and then only URLs starting with the shared
                                        ' prefix.
                                        If isListFinished OrElse _files.Count < 2 OrElse tsUrl.StartsWith(fileMask) Then
                                            _files.Add(tsUrl)
                                        End If
                                        ' The common leading characters of the first two URLs
                                        ' become the mask. For ".../seg_0.ts" and ".../seg_1.ts"
                                        ' that is ".../seg_", so probing later builds
                                        ' ".../seg_2.ts".
                                        If Not isListFinished AndAlso _files.Count = 2 Then
                                            Dim tsUrl0 = _files(0)
                                            Dim chIndex = 0
                                            Dim ch0 = _files(0)
                                            Dim ch1 = _files(1)
                                            Dim samePart = System.Linq.Enumerable.Zip(Of Char, Char, Boolean)(ch0, ch1, Function(a, b) a = b)
                                            fileMask = tsUrl0.Substring(chIndex, samePart.TakeWhile(Function(b) b).Count)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    line = sr.ReadLine
                Loop
            End Using
            ' A playlist that yields no segments, for example when parsing stopped at a
            ' streaming-key tag before any entry, counts as a failed connection.
            If _files.Count = 0 Then
                Return DownloadListViewItem.DownloadState.ConnectionFailed
            End If
            ' Live lists are extended by probing names numbered from the current count onward.
            ' Each name whose check returns 200 is added and adds the last segment duration; the
            ' first other result ends the probing.
            If Not isListFinished Then
                Dim i = _files.Count
                Do
                    Dim segUrl As String = fileMask & i & ".ts"
                    ' A list numbered from 1 already holds the first name probed.
                    If _files.Contains(segUrl) Then i += 1 : Continue Do
                    If 200 <> Functions.Download(segUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 0, False, False, Nothing, "HEAD") Then
                        Exit Do
                    End If
                    duration += lastDuration
                    _files.Add(segUrl)
                    i += 1
                Loop
            End If

            If Not _watch Then
                _currentStreamSize = 0
                _bytesPerSec = 0
                If _muxes Then
                    ' BANDWIDTH is in bits per second, so duration times br/8 gives bytes, and the
                    ' result is then raised by the fixed fraction. For 600 s at 2000000, that is
                    ' 150000000 plus 9940650 = 159940650 bytes.
                    _liveStreamSize = duration * (br / 8)
                    _liveStreamSize += _liveStreamSize * 0.066271
                    _dlInfo(6) = Functions.FormatUFS(_liveStreamSize)
                Else
                    _dlInfo(6) = ""
                End If
                Try
                    _outFile = File.Open(_outputPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read)
                Catch
                    Return DownloadListViewItem.DownloadState.WriteFailed
                End Try

                Dim _dlWatch As New Stopwatch
                _dlWatch.Start()
                ' If the file ends with a marker holding index 3, the offset is 4, so segments 1
                ' to 3 are skipped. Without a marker the offset is 1 and every segment is
                ' downloaded.
                Dim mpegtsOffset As UInteger = GetMpegTsOffset() + 1
                If mpegtsOffset > 1 Then senderWorker.ReportProgress(-1, "RESYNCVID")
                For Each item In _files
                    ' A local declared without an initializer inside a loop keeps its value
                    ' between iterations in Visual Basic, so i counts 1, 2, 3 across the items.
                    Dim i As Integer
                    i += 1
                    If mpegtsOffset <= i Then
                        Dim r = DownloadOrdered(item, CUInt(i), senderWorker, _dlWatch)
                        ' Any state other than Downloading (paused, failed or deciphering error)
                        ' closes the file and releases StopDownload before returning.
                        If r <> DownloadListViewItem.DownloadState.Downloading Then
                            _outFile.Close()
                            _outFile.Dispose()
                            _parseWatch.Set()
                            Return r
                        End If
                    End If
                Next
                _outFile.Close()
                _outFile.Dispose()
                Return DownloadListViewItem.DownloadState.Terminated
            End If

            ' Watch mode pipes segments in order until the player exits or a segment can't be
            ' fetched; the caller then sees Downloading.
            For Each item In _files
                Dim i As Integer
                i += 1
                If DownloadOrdered(item, CUInt(i), Nothing, Nothing) = DownloadListViewItem.DownloadState.WatchStopped Then Exit For
            Next
            Return DownloadListViewItem.DownloadState.Downloading
        End Function

        Private Shared Function ReorderSegments(m3u8Content As String) As String
            Dim line As String = Nothing
            Dim lines As New List(Of String)

            Using sr As New StringReader(m3u8Content)
                ' Functions.PL assigns the read line to line and returns it, so the loop stops at
                ' the end of the text.
                While Functions.PL(line, sr.ReadLine) IsNot Nothing
                    lines.Add(line.Trim())
                End While
            End Using

            ' OrderBy is a stable sort, so key lines move to the front while every other line
            ' keeps its relative order.
            Dim ordered = lines.OrderBy(Function(a As String)
                                            If a.StartsWith("#EXT-X-KEY") Then
                                                Return 0
                                            ElseIf a.StartsWith("#EXT-X-KEY") Then
                                                Return 1
                                            Else
                                                Return 2
                                            End If
                                        End Function)

            m3u8Content = String.Join(Environment.NewLine, ordered)
            Return m3u8Content
        End Function

        Public Sub StopDownload(senderWorker As DownloadWorker2, abort As Boolean)
            ' Setting the pause event wakes a paused worker so it can see the cancellation.
            senderWorker.CancelAsync()
            senderWorker.GetPauseEvent().Set()
            If abort Then
                ' With abort, waits up to 5000 ms for RunDownload to signal that it has stopped.
                _parseWatch.Wait(5000)
            Else
                _parseWatch.Set()
            End If
        End Sub

        Private Function DownloadOrdered(item As String, index As UInteger, bgw As BackgroundWorker, sw As Stopwatch) As DownloadListViewItem.DownloadState
            Dim data As Byte() = Nothing
            ' Retries until data arrives or a download is cancelled. With no player process (file
            ' mode) it never gives up on its own; in watch mode it stops once the player exits.
            Do
                Try
                    data = DownloadData(item, CInt(index), bgw, sw)
                Catch ex As CryptographicException
                    Return DownloadListViewItem.DownloadState.DecipheringFailed
                End Try
                If data IsNot Nothing OrElse (Not _watch AndAlso bgw.CancellationPending) Then Exit Do
            Loop While _clProcess Is Nothing OrElse Not _clProcess.HasExited

            If Not _watch AndAlso bgw.CancellationPending Then
                Return DownloadListViewItem.DownloadState.Paused
            ElseIf _watch AndAlso (data Is Nothing Or _clProcess.HasExited) Then
                Return DownloadListViewItem.DownloadState.WatchStopped
            Else
                Try
                    If Not _watch Then
                        _outFile.Seek(0, SeekOrigin.End)
                        ' From the second segment on, writing starts 188 bytes (one CreateTsPacket
                        ' length) before the end, over the marker packet the previous write
                        ' appended; the last position follows one that added none.
                        If index > 1 AndAlso index < _files.Count Then _outFile.Seek(-188, SeekOrigin.End)
                        ' Every segment before the last two gets a marker packet holding its own
                        ' index, which GetMpegTsOffset reads when resuming.
                        If index < (_files.Count - 1) Then data = ConcatBytes({data, CreateTsPacket(index)})
                        _outFile.Write(data, 0, data.Length)
                        ' Flushing to disk after each segment keeps the file and its marker
                        ' consistent if the process stops.
                        _outFile.Flush(True)
                    Else
                        ' Each segment goes to the player's input from its own thread so a full
                        ' pipe does not block this loop. Write errors are ignored; a closed player
                        ' shows up through HasExited. A thread first waits for the one before it,
                        ' so the segments reach the player whole and in order.
                        Dim previous As Thread = _writer
                        Dim t As New Thread(Sub()
                                                If previous IsNot Nothing Then previous.Join()
                                                Try
                                                    _clProcess.StandardInput.BaseStream.Write(data, 0, data.Length)
                                                Catch
                                                End Try
                                            End Sub)
                        _writer = t
                        t.Start()
                    End If
                Catch
                    Return DownloadListViewItem.DownloadState.WriteFailed
                End Try
                Return DownloadListViewItem.DownloadState.Downloading
            End If
        End Function

        Private Function DownloadData(url As String, index As Integer, senderWorker As BackgroundWorker, sw As Stopwatch) As Byte()
            ' The wait doubles after each failure (1, 2, 4 … 64 s), so retry passes 120 after
            ' seven failures, about 127 s of sleeping in all.
            Const maxTries As UInteger = 120
            Dim step2Data As Byte() = Nothing
            Dim success As Boolean
            Dim success1 As Boolean
            Dim retry As UInteger = 1
            Do
                Try
                    success = False
                    success1 = True
                    Using wc As New CookieWebClient(_cookies, AppConfig.ServerAddress, _ip)
                        wc.Headers.Add("X-Playback-Session-Id", _sessionGuid)
                        step2Data = wc.DownloadData(url)
                        _currentStreamSize += step2Data.Length
                        success = True
                    End Using

                    If Not _watch Then
                        _dlInfo(3) = Functions.FormatUFS(_currentStreamSize)
                        Dim bps As UInteger = 0
                        ' Speed is sampled at most once per second. 3000000 bytes now, 1000000 at
                        ' the last sample and 2000 ms elapsed give 1000000 B/s.
                        If sw.ElapsedMilliseconds >= 1000 Then
                            bps = (_currentStreamSize - _bytesPerSec) / (sw.ElapsedMilliseconds / 1000)
                            _dlInfo(4) = Functions.FormatUFS(bps) & "/s"
                            _bytesPerSec = _currentStreamSize
                            sw.Restart()
                        End If

                        If bps > 0 Then
                            ' Time left uses the estimated total. Once the download passes the
                            ' estimate, the value is negative and shown as "-∞".
                            Dim timeLeft = TimeSpan.FromSeconds((_liveStreamSize - _currentStreamSize) / bps)
                            If timeLeft.TotalMilliseconds < 0 Then
                                _dlInfo(5) = "-∞"
                            Else
                                _dlInfo(5) = If(timeLeft.Hours > 0, timeLeft.ToString("h\:mm\:ss"), timeLeft.ToString("m\:ss"))
                            End If
                        End If
                        success = True
                    End If
                Catch ex As WebException
                    ' From the fourth failure on (retry 8 and up), a 404 is accepted as an empty
                    ' segment so a missing piece does not stall the stream, and the worker is told
                    ' to resync.
                    If Not _watch AndAlso retry > 4 Then
                        Try
                            If CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound Then
                                step2Data = New Byte() {}
                                success = True
                            End If
                        Catch
                        End Try
                        senderWorker.ReportProgress(-1, "RESYNCALL")
                    End If
                    Thread.Sleep(retry * 1000)
                    retry = retry * 2
                End Try
                If _key IsNot Nothing Then
                    Try
                        step2Data = DecryptSegment(step2Data, index)
                    Catch
                        ' A decryption error marks the attempt failed and doubles the backoff. If
                        ' the loop ends this way, the caller gets a CryptographicException.
                        success = False
                        success1 = False
                        retry = retry * 2
                    End Try
                End If
            Loop While Not (success OrElse retry >= maxTries Or (Not _watch AndAlso senderWorker.CancellationPending))

            If Not success1 Then
                Throw New CryptographicException()
            ElseIf Not success Or (Not _watch AndAlso senderWorker.CancellationPending) Then
                Return Nothing
            Else
                If Not _watch Then
                    If step2Data IsNot Nothing Then
                        If _muxes Then
                            ' Progress is per mille. In muxed mode it is bytes against the
                            ' estimate; otherwise segment 3 of 12 reports 250.
                            senderWorker.ReportProgress((_currentStreamSize * 1000) / _liveStreamSize, _dlInfo)
                        Else
                            senderWorker.ReportProgress(index * 1000 / _files.Count, _dlInfo)
                        End If
                    End If
                End If
                Return step2Data
            End If
        End Function

        Public Function DecryptSegment(data As Byte(), index As Integer) As Byte()
            Using mmstr As New MemoryStream
                ' Rijndael defaults to CBC with PKCS7 padding, so wrong key or IV bytes usually
                ' fail as a padding error when the stream closes.
                Dim rik As Rijndael = Rijndael.Create()
                rik.Key = _key
                ' The IV is the key tag's, else the segment's media sequence number (the list's first
                ' number plus the 1-based position less one) as a 16-byte big-endian number: for
                ' 5, GetBytes gives 05 00 …, Resize pads it to 16 bytes, and Reverse leaves 00 … 05.
                Dim iv As Byte() = BitConverter.GetBytes(_mediaSequence + index - 1)
                Array.Resize(iv, 16)
                Array.Reverse(iv)
                rik.IV = If(_keyIV, iv)
                ' Closing the CryptoStream flushes the final block into mmstr, so ToArray must
                ' come after the Using block ends.
                Using cs As New CryptoStream(mmstr, rik.CreateDecryptor(), CryptoStreamMode.Write)
                    cs.Write(data, 0, data.Length)
                End Using
                Return mmstr.ToArray
            End Using
        End Function

        ''' <summary>
        ''' Builds a 188-byte packet: four fixed leading bytes that GetMpegTsOffset checks, byte 4
        ''' zero, bytes 5 to 8 the index in machine byte order, and the rest filled with 255. Index
        ''' 3 gives 03 00 00 00 in bytes 5 to 8 on a little-endian machine.
        ''' </summary>
        Private Function CreateTsPacket(vTime As UInteger) As Byte()
            Dim result As Byte() = New Byte(187) {}
            result(0) = 71
            result(1) = 31
            result(2) = 254
            result(3) = 16
            Dim tBytes = BitConverter.GetBytes(vTime)
            result(5) = tBytes(0)
            result(6) = tBytes(1)
            result(7) = tBytes(2)
            result(8) = tBytes(3)
            For index = 9 To result.Length - 1
                result(index) = 255
            Next
            Return result
        End Function

        Private Function GetMpegTsOffset() As UInteger
            GetMpegTsOffset = 0

            Try
                ' A file shorter than 188 bytes makes Seek throw, which the empty Catch turns into
                ' offset 0 (start from the first segment).
                _outFile.Seek(-188, SeekOrigin.End)
                If (_outFile.ReadByte() <> 71) Then Exit Function
                If _outFile.ReadByte() <> 31 OrElse _outFile.ReadByte() <> 254 Then Exit Function
                ' Three bytes have been read, so skipping two lands on byte 5, where
                ' CreateTsPacket put the index.
                _outFile.Seek(2, SeekOrigin.Current)
                Dim offsetBytes(3) As Byte
                _outFile.Read(offsetBytes, 0, 4)
                GetMpegTsOffset = BitConverter.ToUInt32(offsetBytes, 0)
                parser.SetIsReady(True)
                ' On resume, the counters start from the existing file length so that speed and
                ' size figures include earlier bytes.
                _currentStreamSize = (New FileInfo(_outputPath)).Length
                _bytesPerSec = _currentStreamSize
            Catch
            End Try
        End Function

        Private Function ConcatBytes(x As Byte()()) As Byte()
            ' Allocates the summed length once and copies each array after the previous one.
            Dim result As Byte() = New Byte(x.Sum(Function(v) v.Length) - 1) {}
            Dim offset As Integer = 0
            For Each bt As Byte() In x
                System.Buffer.BlockCopy(bt, 0, result, offset, bt.Length)
                offset += bt.Length
            Next
            Return result
        End Function

        ''' <summary>
        ''' Gets the list of available quality streams.
        ''' </summary>
        ''' <returns>A list of available quality streams.</returns>
        Public Function GetVariantStreams() As List(Of Tuple(Of Integer, Size))
            ' Returns Nothing unless Path is a master playlist.
            Dim str As String = Functions.Download(Path, _cookies, Nothing, Nothing, Nothing, Nothing, True, _iFrameRParam, GetHeaders(), Nothing, False, 0, False, False, _ip, GetUserAgent())
            If String.IsNullOrEmpty(str) OrElse Not str.Contains("#EXT-X-STREAM-INF") Then Return Nothing
            Dim streamList As New List(Of Tuple(Of Integer, Size))
            Using sr As New StringReader(str)
                Dim line As String = sr.ReadLine
                Do Until line Is Nothing
                    If line.Contains("#EXT-X-STREAM-INF") Then
                        Dim br As Integer
                        If Integer.TryParse(Regex.Match(line, "BANDWIDTH=(\d+)").Groups(1).Value, br) Then
                            Dim m3L As String = sr.ReadLine
                            If m3L IsNot Nothing Then
                                m3L = New Uri(New Uri(Path), m3L).ToString()
                                str = Functions.Download(m3L, _cookies, Nothing, Nothing, Nothing, Nothing, True, _iFrameRParam, GetHeaders(), Nothing, False, 0, False, False, _ip, GetUserAgent())
                                If Not String.IsNullOrEmpty(str) Then
                                    ' Only variant playlists without #EXT-X-PLAYLIST-TYPE are
                                    ' listed.
                                    If Not str.Contains("#EXT-X-PLAYLIST-TYPE") Then
                                        ' Takes the RESOLUTION value up to the next comma.
                                        ' "RESOLUTION=1280x720,CODECS=…" gives width 1280 and
                                        ' height 720.
                                        Dim mm = line.Substring(line.IndexOf("RESOLUTION=", StringComparison.Ordinal) + 11)
                                        If mm.Contains(",") Then mm = mm.Substring(0, mm.IndexOf(",", StringComparison.Ordinal))
                                        If line.Contains("RESOLUTION=") Then
                                            Dim ww = mm.Substring(0, mm.IndexOf("x", StringComparison.Ordinal))
                                            Dim hh = mm.Substring(mm.IndexOf("x", StringComparison.Ordinal) + 1)
                                            streamList.Add(New Tuple(Of Integer, Size)(br, New Size(CInt(ww), CInt(hh))))
                                        Else
                                            ' Without RESOLUTION, the size is Nothing, which for
                                            ' the Size structure means width and height 0.
                                            streamList.Add(New Tuple(Of Integer, Size)(br, Nothing))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    line = sr.ReadLine
                Loop
            End Using
            Return streamList
        End Function

    End Class

End Namespace
