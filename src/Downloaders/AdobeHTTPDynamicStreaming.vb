Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Downloaders

    ''' <summary>
    ''' Downloads an Adobe HTTP Dynamic Streaming (HDS) stream: the f4m manifest names a bootstrap
    ''' box that lists the fragments, whose media data are FLV tags written one after another into
    ''' an FLV file, or into a player's standard input when watching.
    ''' </summary>
    Public NotInheritable Class AdobeHTTPDynamicStreaming

        Private _manifestUrl As String
        Private _outputPath As String
        Private _ip As IPAddress
        Private _useProxy As Boolean
        Private _userAgent As String
        Private _cookies As New CookieContainer
        Private _clProcess As Process
        Private _watch As Boolean
        Private _proxy As IWebProxy
        Private _currentStreamSize, _bytesPerSec, _streamSize As Long
        ''' <summary>
        ''' Slots 3 to 6 hold downloaded size, speed, time left and estimated total size, sent with
        ''' each progress report.
        ''' </summary>
        Private _dlInfo As String() = New String(6) {}
        Private _parseWatch As New ManualResetEventSlim(False)

        ''' <summary>
        ''' Creates an instance of AdobeHTTPDynamicStreaming.
        ''' </summary>
        ''' <param name="url">URL of the f4m manifest.</param>
        ''' <param name="outputPath">The FLV file written.</param>
        ''' <param name="ip">IP address to send the ClientIP header.</param>
        ''' <param name="useProxy">Fragments are fetched through the LocalProxyServer.</param>
        ''' <param name="name">User agent sent with every request.</param>
        Public Sub New(url As String, outputPath As String, ip As IPAddress, useProxy As Boolean, name As String)
            _manifestUrl = url
            _outputPath = outputPath
            _ip = ip
            _useProxy = useProxy
            _userAgent = If(String.IsNullOrEmpty(name), AppConfig.ServerAddress, name)
        End Sub

        ''' <summary>
        ''' Creates an instance of AdobeHTTPDynamicStreaming for watching.
        ''' </summary>
        Public Sub New(url As String, ip As IPAddress, useProxy As Boolean, name As String)
            Me.New(url, Nothing, ip, useProxy, name)
        End Sub

        ''' <summary>
        ''' The f4m manifest addresses found in a text, such as a page or a JSON answer, with their
        ''' query; escaped slashes ("\/") are read as slashes.
        ''' </summary>
        Public Shared Function cbg(text As String) As List(Of String)
            Dim manifests As New List(Of String)
            If String.IsNullOrEmpty(text) Then Return manifests
            For Each m As Match In Regex.Matches(text.Replace("\/", "/"), "https?://[^\s""'<>]+?\.f4m(\?[^\s""'<>]*)?", RegexOptions.IgnoreCase)
                If Not manifests.Contains(m.Value) Then manifests.Add(m.Value)
            Next
            Return manifests
        End Function

        Public Sub StartWatching(playerProcess As DumpProcess, window As Form, savePath As String, useFFY As Boolean)
            _clProcess = playerProcess
            _watch = True
            Download(Nothing, window, savePath)
        End Sub

        ''' <summary>
        ''' Stops a download. With force, waits up to 5 s for Download to leave its fragment loop.
        ''' </summary>
        Public Sub [Stop](worker As BackgroundWorker, force As Boolean)
            worker.CancelAsync()
            Dim dumpWorker As DownloadWorker2 = TryCast(worker, DownloadWorker2)
            If dumpWorker IsNot Nothing Then dumpWorker.GetPauseEvent().Set()
            If force Then
                _parseWatch.Wait(5000)
            Else
                _parseWatch.Set()
            End If
        End Sub

        ''' <summary>
        ''' Downloads the stream named in the constructor; manifestUrl is not read. In watch mode
        ''' worker is Nothing and the data go to the player until it exits.
        ''' </summary>
        Public Function Download(worker As BackgroundWorker, window As Form, manifestUrl As Object) As DownloadListViewItem.DownloadState
            _parseWatch.Reset()
            Try
                Return RunDownload(worker)
            Finally
                _parseWatch.Set()
            End Try
        End Function

        Private Function RunDownload(worker As BackgroundWorker) As DownloadListViewItem.DownloadState
            If _useProxy Then
                Try
                    LocalProxyServer.GetInstance().Start()
                    _proxy = New WebProxy(LocalProxyServer.GetInstance().GetLoopbackAddress().ToString(), LocalProxyServer.GetInstance().GetPort())
                Catch
                    Return DownloadListViewItem.DownloadState.ProxyFailed
                End Try
            End If

            ' A set-level manifest names the stream manifests in its media elements' href; the one
            ' of highest bitrate is followed.
            Dim manifestUrl As String = _manifestUrl
            Dim manifest As XDocument = Nothing
            Dim media As XElement = Nothing
            For level As Integer = 1 To 2
                Dim text As String = Functions.Download(manifestUrl, _cookies, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, _ip, _userAgent)
                If String.IsNullOrEmpty(text) Then Return DownloadListViewItem.DownloadState.ManifestFailed
                Try
                    manifest = XDocument.Parse(text)
                Catch
                    Return DownloadListViewItem.DownloadState.ManifestFailed
                End Try
                media = Nothing
                For Each m As XElement In ManifestElements(manifest, "media")
                    If media Is Nothing OrElse Bitrate(m) > Bitrate(media) Then media = m
                Next
                If media Is Nothing Then Return DownloadListViewItem.DownloadState.ManifestFailed
                If media.Attribute("href") Is Nothing Then Exit For
                manifestUrl = New Uri(New Uri(manifestUrl), media.Attribute("href").Value).ToString()
            Next
            If media.Attribute("href") IsNot Nothing Then Return DownloadListViewItem.DownloadState.ManifestFailed
            If media.Attribute("drmAdditionalHeaderId") IsNot Nothing OrElse ManifestElements(manifest, "drmAdditionalHeader").Any() Then
                Return DownloadListViewItem.DownloadState.DRM
            End If

            Dim baseUrl As String = manifestUrl
            Dim baseElement As XElement = ManifestElements(manifest, "baseURL").FirstOrDefault()
            If baseElement IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(baseElement.Value) Then baseUrl = baseElement.Value.Trim().TrimEnd("/"c) & "/"
            Dim query As String = New Uri(manifestUrl).Query

            ' The bootstrap box is given inline (base64) or by its own address.
            Dim bootstrapId As String = If(media.Attribute("bootstrapInfoId") Is Nothing, Nothing, media.Attribute("bootstrapInfoId").Value)
            Dim bootstrapElement As XElement = ManifestElements(manifest, "bootstrapInfo").FirstOrDefault(Function(b) bootstrapId Is Nothing OrElse (b.Attribute("id") IsNot Nothing AndAlso b.Attribute("id").Value = bootstrapId))
            If bootstrapElement Is Nothing Then Return DownloadListViewItem.DownloadState.ManifestFailed
            Dim bootstrap As Byte()
            Try
                If bootstrapElement.Attribute("url") IsNot Nothing Then
                    bootstrap = DownloadBytes(New Uri(New Uri(baseUrl), bootstrapElement.Attribute("url").Value).ToString() & query)
                Else
                    bootstrap = Convert.FromBase64String(bootstrapElement.Value.Trim())
                End If
            Catch
                Return DownloadListViewItem.DownloadState.ConnectionFailed
            End Try
            Dim fragments As List(Of KeyValuePair(Of Long, Long))
            Try
                fragments = ReadFragmentList(bootstrap)
            Catch
                Return DownloadListViewItem.DownloadState.ManifestFailed
            End Try
            If fragments.Count = 0 Then Return DownloadListViewItem.DownloadState.ManifestFailed
            Dim fragmentBase As String = New Uri(New Uri(baseUrl), media.Attribute("url").Value).ToString()

            Dim output As Stream
            If _watch Then
                output = _clProcess.StandardInput.BaseStream
            Else
                _currentStreamSize = 0
                _bytesPerSec = 0
                ' Estimated size is the manifest's duration in seconds times the bitrate in
                ' kbit/s; without either, progress goes by fragment count only.
                Dim duration As Double = 0
                Dim durationElement As XElement = ManifestElements(manifest, "duration").FirstOrDefault()
                If durationElement IsNot Nothing Then Double.TryParse(durationElement.Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, duration)
                _streamSize = CLng(duration * Bitrate(media) * 1000 / 8)
                _dlInfo(6) = If(_streamSize > 0, Functions.FormatUFS(_streamSize), "")
                Try
                    output = File.Open(_outputPath, FileMode.Create, FileAccess.Write, FileShare.Read)
                Catch
                    Return DownloadListViewItem.DownloadState.WriteFailed
                End Try
            End If

            Try
                ' FLV header: signature, version 1, audio and video present, header size 9, then
                ' the first PreviousTagSize (0).
                If Not WriteData(output, New Byte() {&H46, &H4C, &H56, 1, 5, 0, 0, 0, 9, 0, 0, 0, 0}) Then Return If(_watch, DownloadListViewItem.DownloadState.Downloading, DownloadListViewItem.DownloadState.WriteFailed)
                Dim sw As New Stopwatch
                sw.Start()
                For index As Integer = 0 To fragments.Count - 1
                    If _watch Then
                        If _clProcess.HasExited Then Exit For
                    ElseIf worker.CancellationPending Then
                        Return DownloadListViewItem.DownloadState.Paused
                    End If
                    Dim url As String = fragmentBase & "Seg" & fragments(index).Key & "-Frag" & fragments(index).Value & query
                    Dim data As Byte() = Nothing
                    Dim failure As DownloadListViewItem.DownloadState = DownloadFragment(url, worker, data)
                    If data Is Nothing Then
                        If _watch Then Exit For
                        Return failure
                    End If
                    Dim tags As Byte() = ReadMediaData(data)
                    If Not WriteData(output, tags) Then
                        If _watch Then Exit For
                        Return DownloadListViewItem.DownloadState.WriteFailed
                    End If
                    If Not _watch Then ReportProgress(worker, index + 1, fragments.Count, tags.Length, sw)
                Next
            Finally
                If Not _watch Then output.Close()
            End Try
            ' Watch mode always reports Downloading, whatever ended the loop.
            Return If(_watch, DownloadListViewItem.DownloadState.Downloading, DownloadListViewItem.DownloadState.Terminated)
        End Function

        ''' <summary>
        ''' Tries a fragment four times, waiting 1, 2 and 4 s between tries. On failure data stays
        ''' Nothing and the state tells why.
        ''' </summary>
        Private Function DownloadFragment(url As String, worker As BackgroundWorker, ByRef data As Byte()) As DownloadListViewItem.DownloadState
            Dim result As DownloadListViewItem.DownloadState = DownloadListViewItem.DownloadState.ConnectionFailed
            For attempt As Integer = 0 To 3
                If attempt > 0 Then Thread.Sleep(1000 << (attempt - 1))
                If Not _watch AndAlso worker.CancellationPending Then Return DownloadListViewItem.DownloadState.Paused
                Try
                    data = DownloadBytes(url)
                    Return DownloadListViewItem.DownloadState.Downloading
                Catch ex As WebException
                    Dim response As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                    If _useProxy AndAlso (response Is Nothing OrElse response.StatusCode = HttpStatusCode.NotFound) Then
                        result = DownloadListViewItem.DownloadState.ProxyDidNotFindFragment
                    ElseIf response IsNot Nothing AndAlso (response.StatusCode = HttpStatusCode.Forbidden OrElse response.StatusCode = HttpStatusCode.Unauthorized) Then
                        result = DownloadListViewItem.DownloadState.DRM
                    Else
                        result = DownloadListViewItem.DownloadState.ConnectionFailed
                    End If
                Catch
                    result = DownloadListViewItem.DownloadState.ConnectionFailed
                End Try
            Next
            data = Nothing
            Return result
        End Function

        Private Function DownloadBytes(url As String) As Byte()
            Using wc As New CookieWebClient(_cookies, _userAgent, _ip)
                If _proxy IsNot Nothing Then wc.Proxy = _proxy
                Return wc.DownloadData(url)
            End Using
        End Function

        Private Function WriteData(output As Stream, data As Byte()) As Boolean
            Try
                output.Write(data, 0, data.Length)
                output.Flush()
                Return True
            Catch
                Return False
            End Try
        End Function

        Private Sub ReportProgress(worker As BackgroundWorker, done As Integer, count As Integer, written As Integer, sw As Stopwatch)
            _currentStreamSize += written
            _dlInfo(3) = Functions.FormatUFS(_currentStreamSize)
            Dim bps As Long = 0
            If sw.ElapsedMilliseconds >= 1000 Then
                bps = CLng((_currentStreamSize - _bytesPerSec) / (sw.ElapsedMilliseconds / 1000))
                _dlInfo(4) = Functions.FormatUFS(bps) & "/s"
                _bytesPerSec = _currentStreamSize
                sw.Restart()
            End If
            If bps > 0 Then
                ' Time left goes by the estimated size when known, else by the fragments left at
                ' the mean fragment size so far.
                Dim left As Long = If(_streamSize > 0, _streamSize - _currentStreamSize, CLng(_currentStreamSize / done * (count - done)))
                Dim timeLeft = TimeSpan.FromSeconds(left / bps)
                If timeLeft.TotalMilliseconds < 0 Then
                    _dlInfo(5) = "-∞"
                Else
                    _dlInfo(5) = If(timeLeft.Hours > 0, timeLeft.ToString("h\:mm\:ss"), timeLeft.ToString("m\:ss"))
                End If
            End If
            worker.ReportProgress(CInt(done * 1000L \ count), _dlInfo)
        End Sub

        Private Shared Function ManifestElements(manifest As XDocument, name As String) As IEnumerable(Of XElement)
            Return manifest.Root.Elements().Where(Function(e) e.Name.LocalName = name)
        End Function

        Private Shared Function Bitrate(media As XElement) As Integer
            Dim value As Integer
            If media.Attribute("bitrate") IsNot Nothing Then Integer.TryParse(media.Attribute("bitrate").Value, value)
            Return value
        End Function

        ''' <summary>
        ''' The FLV tags a fragment carries: the payloads of its mdat boxes.
        ''' </summary>
        Private Shared Function ReadMediaData(fragment As Byte()) As Byte()
            Using result As New MemoryStream
                Dim position As Long = 0
                Do While position + 8 <= fragment.Length
                    Dim start As Long = position
                    Dim size As Long = ReadUInt32(fragment, position)
                    Dim type As String = Encoding.ASCII.GetString(fragment, CInt(position), 4)
                    position += 4
                    If size = 1 Then
                        size = CLng(ReadUInt64(fragment, position))
                    ElseIf size = 0 Then
                        size = fragment.Length - start
                    End If
                    If size < position - start OrElse start + size > fragment.Length Then size = fragment.Length - start
                    If type = "mdat" Then result.Write(fragment, CInt(position), CInt(start + size - position))
                    position = start + size
                Loop
                Return result.ToArray()
            End Using
        End Function

        ''' <summary>
        ''' The (segment, fragment) numbers of the stream, from the bootstrap box (abst) and its
        ''' segment run (asrt) and fragment run (afrt) tables.
        ''' </summary>
        Private Shared Function ReadFragmentList(data As Byte()) As List(Of KeyValuePair(Of Long, Long))
            Dim position As Long = 0
            Dim boxEnd As Long = ReadBoxHeader(data, position, "abst")
            position += 4 ' version and flags
            position += 4 ' bootstrap info version
            position += 1 ' profile, live, update
            position += 4 ' time scale
            position += 8 ' current media time
            position += 8 ' SMPTE time code offset
            ReadString(data, position) ' movie identifier
            SkipStrings(data, position) ' servers
            SkipStrings(data, position) ' qualities
            ReadString(data, position) ' DRM data
            ReadString(data, position) ' metadata
            Dim segments As New List(Of KeyValuePair(Of Long, Long)) ' first segment, fragments per segment
            Dim segmentTableCount As Integer = data(CInt(position))
            position += 1
            For table As Integer = 1 To segmentTableCount
                Dim tableEnd As Long = ReadBoxHeader(data, position, "asrt")
                position += 4
                SkipStrings(data, position)
                Dim entries As Long = ReadUInt32(data, position)
                For entry As Long = 1 To entries
                    Dim firstSegment As Long = ReadUInt32(data, position)
                    segments.Add(New KeyValuePair(Of Long, Long)(firstSegment, ReadUInt32(data, position)))
                Next
                position = tableEnd
            Next
            Dim firstFragment As Long = 1
            Dim fragmentTableCount As Integer = data(CInt(position))
            position += 1
            For table As Integer = 1 To fragmentTableCount
                Dim tableEnd As Long = ReadBoxHeader(data, position, "afrt")
                position += 4 ' version and flags
                position += 4 ' time scale
                SkipStrings(data, position)
                Dim entries As Long = ReadUInt32(data, position)
                If table = 1 AndAlso entries > 0 Then firstFragment = ReadUInt32(data, position)
                position = tableEnd
            Next

            ' Each segment run lasts until the next one starts; the last run is one segment.
            Dim result As New List(Of KeyValuePair(Of Long, Long))
            Dim fragment As Long = firstFragment
            For i As Integer = 0 To segments.Count - 1
                Dim segmentCount As Long = If(i < segments.Count - 1, segments(i + 1).Key - segments(i).Key, 1)
                For segment As Long = segments(i).Key To segments(i).Key + segmentCount - 1
                    For n As Long = 1 To segments(i).Value
                        result.Add(New KeyValuePair(Of Long, Long)(segment, fragment))
                        fragment += 1
                    Next
                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' Reads a box header of the given type at position and returns the box's end.
        ''' </summary>
        Private Shared Function ReadBoxHeader(data As Byte(), ByRef position As Long, type As String) As Long
            Dim start As Long = position
            Dim size As Long = ReadUInt32(data, position)
            If Encoding.ASCII.GetString(data, CInt(position), 4) <> type Then Throw New InvalidDataException(type)
            position += 4
            If size = 1 Then size = CLng(ReadUInt64(data, position))
            If size = 0 Then size = data.Length - start
            Return start + size
        End Function

        Private Shared Function ReadUInt32(data As Byte(), ByRef position As Long) As Long
            Dim value As Long = (CLng(data(CInt(position))) << 24) Or (CLng(data(CInt(position + 1))) << 16) Or (CLng(data(CInt(position + 2))) << 8) Or data(CInt(position + 3))
            position += 4
            Return value
        End Function

        Private Shared Function ReadUInt64(data As Byte(), ByRef position As Long) As ULong
            Dim high As Long = ReadUInt32(data, position)
            Return (CULng(high) << 32) Or CULng(ReadUInt32(data, position))
        End Function

        Private Shared Function ReadString(data As Byte(), ByRef position As Long) As String
            Dim start As Long = position
            Do While data(CInt(position)) <> 0
                position += 1
            Loop
            position += 1
            Return Encoding.UTF8.GetString(data, CInt(start), CInt(position - start - 1))
        End Function

        ''' <summary>
        ''' Skips a count byte and that many strings.
        ''' </summary>
        Private Shared Sub SkipStrings(data As Byte(), ByRef position As Long)
            Dim count As Integer = data(CInt(position))
            position += 1
            For i As Integer = 1 To count
                ReadString(data, position)
            Next
        End Sub

    End Class

End Namespace
