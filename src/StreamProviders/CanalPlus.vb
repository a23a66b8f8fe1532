' Finds downloadable video streams for one video site from a page address or search text, and
' walks a tree of linked JSON catalogue nodes. GetURL and GetURLFromSearch reduce their input to a
' programme identifier or a list of search hits, fetch the programme JSON, and pass its media
' block to GetURLFromCanalPlusSelector, which builds command lines in a fixed stream-type
' priority. Probing a stream with an external program fills the instance field extraArgument,
' which later command lines reuse. The shared Parse methods recurse through catalogue JSON,
' pushing and popping titles on titlePath and reporting each finished path through a
' DownloadWorker.
Imports System.IO
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports Newtonsoft.Json.JsonConvert
Imports Newtonsoft.Json.Linq

Namespace StreamProviders
Public NotInheritable Class CanalPlus
    Inherits StreamProvider

    ''' <summary>
    ''' Filled lazily by TestStream from Functions.cgx and appended to the external program's
    ''' arguments; the command built after a probe in GetURLFromCanalPlusSelector relies on
    ''' TestStream having run first.
    ''' </summary>
    Private extraArgument As String = Nothing

    ''' <summary>
    ''' Display name of the provider, taken from a fixed string table entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return StringTable.aug(-352552712)
    End Function

    ''' <summary>
    ''' Claims a scheme only on an exact, case-sensitive match with one fixed value, the same value
    ''' GetURL uses as the replayPlus identifier for one host family.
    ''' </summary>
    Public Overrides Function HandlesThisScheme(scheme As String) As Boolean
        Return scheme = StringTable.aug(-352512602)
    End Function

    ''' <summary>
    ''' Uses only the text after the last colon of rawInput as the search term, URL-escaped, so
    ''' "x:foo bar" searches for "foo%20bar"; returns Nothing, not an empty list, if any step
    ''' throws.
    ''' </summary>
    Public Overrides Function GetURLFromSearch(rawInput As String) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim found As New List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim startVideo As String = Uri.EscapeDataString(rawInput.Split(":"c).Last)
        Try
            Dim searchJson As String = Functions.cgs(String.Format(StringTable.aug(-352512622), startVideo), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            ' The search result must be a JSON array; any other shape makes DirectCast throw,
            ' which the Catch below turns into Nothing.
            Dim searchData As JArray = DirectCast(DeserializeObject(searchJson), JArray)

            For Each video As JObject In searchData
                ' Title is two fields of the same nested object joined by a fixed separator,
                ' matching how GetStreamsByIdentifier builds its video name.
                Dim videoFullTitle As String = String.Join(StringTable.aug(-352529583), New String() {video(StringTable.aug(-352532141))(StringTable.aug(-352512546))(StringTable.aug(-352533152)).ToString(), video(StringTable.aug(-352532141))(StringTable.aug(-352512546))(StringTable.aug(-352512568)).ToString()})
                ' A suffix taken from a different object of the same hit is appended, so hits
                ' sharing a programme title stay distinguishable.
                videoFullTitle = videoFullTitle & StringTable.aug(-352583569) & video(StringTable.aug(-352512967))(StringTable.aug(-352512978)).ToString()

                ' Each hit contributes whatever streams its media block yields; a hit with no
                ' usable stream adds nothing rather than failing the search.
                found.AddRange(GetURLFromCanalPlusSelector(DirectCast(video(StringTable.aug(-352512994))(StringTable.aug(-352513014)), JObject), videoFullTitle))
            Next

            Return found
        Catch
        End Try

        Return Nothing
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        ' Domain matching is a regular expression test, so partial host matches count unless the
        ' pattern anchors itself.
        Return Regex.IsMatch(domain, StringTable.aug(-352512905))
    End Function

    ''' <summary>
    ''' Picks a replayPlus identifier from the host, finds the programme id (from the fragment, the
    ''' URL, the page HTML or a second fetch), then asks GetStreamsByIdentifier for streams; one
    ''' host family can instead be handed to MirrorStreamProvider.
    ''' </summary>
    Public Overrides Function GetURL(pageUri As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
        ' Default identifier, kept when no host rule below matches.
        Dim replayPlus As String = StringTable.aug(-352512860)

        Dim idProgramme As String = Nothing

        Dim FoundFiles As New List(Of StreamProviderSelector.FoundFileCommandLine)

        ' For addresses whose local path contains a fixed marker, the page is first resolved to
        ' its redirect target; this call sits outside the Try, so a failed lookup or a Nothing
        ' redirectLocation (New Uri throws) reaches the caller.
        If pageUri.LocalPath.Contains(StringTable.aug(-352512878)) Then
            Dim redirectLocation As String = Nothing
            Functions.cgs(pageUri.ToString(), Nothing, Nothing, Nothing, StringTable.aug(-352542442), redirectLocation, False, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            pageUri = New Uri(redirectLocation)
        End If

        Try
            ' Hosts ending in one suffix switch to the scheme's identifier; a narrower suffix
            ' inside that family also carries the programme id in the URL fragment, which skips
            ' the page fetch below.
            If pageUri.Host.EndsWith(StringTable.aug(-352512895)) Then
                replayPlus = StringTable.aug(-352512602)

                If pageUri.Host.EndsWith(StringTable.aug(-352512780)) Then
                    ' Groups(1).Value is an empty string when the fragment does not match, so
                    ' idProgramme becomes "" rather than Nothing and the page is not fetched.
                    idProgramme = Regex.Match(pageUri.Fragment, StringTable.aug(-352512814)).Groups(1).Value
                End If
            ElseIf Regex.IsMatch(pageUri.Host, StringTable.aug(-352512804)) Then
                If pageUri.Host.Contains(StringTable.aug(-352512199)) Then
                    replayPlus = StringTable.aug(-352512199)
                ElseIf pageUri.Host.Contains(StringTable.aug(-352512219)) OrElse pageUri.Host.Contains(StringTable.aug(-352512238)) Then
                    replayPlus = StringTable.aug(-352512219)
                ElseIf pageUri.Host.Contains(StringTable.aug(-352512229)) OrElse pageUri.Host.Contains(StringTable.aug(-352512255)) Then
                    replayPlus = StringTable.aug(-352512229)
                End If
            End If

            ' Only reached without an id from the fragment; the page HTML is fetched once and
            ' parsed for possible node lookups further down.
            If idProgramme Is Nothing Then
                Dim urlHTML As String = Functions.cgs(pageUri.ToString(), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

                Dim HTML As New HtmlDocument
                HTML.LoadHtml(urlHTML)

                If replayPlus = StringTable.aug(-352512860) Or replayPlus = StringTable.aug(-352512229) Or replayPlus = StringTable.aug(-352512255) Then
                    ' For these identifiers the id is first sought in the page address itself, and
                    ' only if that yields an empty string is the HTML searched across lines,
                    ' ignoring case.
                    idProgramme = Regex.Match(pageUri.ToString(), StringTable.aug(-352512243)).Groups(1).Value

                    If String.IsNullOrEmpty(idProgramme) Then
                        idProgramme = Regex.Match(urlHTML, StringTable.aug(-352512158), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                    End If
                Else
                    Dim mediaJSON As String = Functions.cgs(pageUri.ToString(), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    ' Other identifiers take the id from a second fetch of the same page address,
                    ' searched with a different pattern.
                    idProgramme = Regex.Match(mediaJSON, StringTable.aug(-352512105), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value

                    ' When no id was found and the identifier is the first host-specific one, a
                    ' node in the page HTML supplies a media id and the whole lookup is delegated;
                    ' a missing attribute throws and is caught below.
                    If String.IsNullOrEmpty(idProgramme) AndAlso replayPlus = StringTable.aug(-352512199) Then
                        Dim programmeNode As HtmlNode = HTML.DocumentNode.SelectSingleNode(StringTable.aug(-352512002))
                        If programmeNode IsNot Nothing Then
                            Dim mediaId As String = programmeNode.Attributes(StringTable.aug(-352512471)).Value

                            Dim mirror As New MirrorStreamProvider
                            Return mirror.BuildCommandsFromJson(mediaId)
                        End If
                    End If
                End If
            End If

            ' An empty idProgramme is still passed on; the remote lookup then decides whether
            ' anything comes back.
            Return GetStreamsByIdentifier(idProgramme, replayPlus)
        Catch
            ' Any failure after the redirect step yields Nothing, so callers must treat Nothing as
            ' "no streams".
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches programme JSON from a URL template filled with the identifier then the id, checks a
    ''' status field, names the video from two nested fields, and extracts streams from the media
    ''' block; FetchJsonInfo uses the same template.
    ''' </summary>
    Public Function GetStreamsByIdentifier(idProgramme As String, replayPlus As String) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim searchReplayJson As String = Functions.cgs(String.Format(StringTable.aug(-352512511), replayPlus, idProgramme), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        ' An empty or Nothing response means no programme; returning here avoids DeserializeObject
        ' failing on empty text.
        If String.IsNullOrEmpty(searchReplayJson) Then
            Return Nothing
        End If

        Dim searchData As JObject = DirectCast(DeserializeObject(searchReplayJson), JObject)

        ' A fixed value in the status field marks an unavailable programme, reported as Nothing
        ' instead of an empty list.
        If CStr(searchData(StringTable.aug(-352526779))) = StringTable.aug(-352580393) Then
            Return Nothing
        End If

        Dim idVideo As String = String.Join(StringTable.aug(-352529583), New String() {searchData(StringTable.aug(-352532141))(StringTable.aug(-352512546))(StringTable.aug(-352533152)).ToString(), searchData(StringTable.aug(-352532141))(StringTable.aug(-352512546))(StringTable.aug(-352512568)).ToString()})

        ' searchData is reused to hold only the nested media object whose keys are stream types.
        searchData = DirectCast(searchData(StringTable.aug(-352512994))(StringTable.aug(-352513014)), JObject)

        Dim foundFiles As List(Of StreamProviderSelector.FoundFileCommandLine) = GetURLFromCanalPlusSelector(searchData, idVideo)

        Return foundFiles
    End Function

    ''' <summary>
    ''' Maps two known stream type keys to their own quality labels; every other key, including
    ''' Nothing, gets one default label.
    ''' </summary>
    Friend Function MapQualityLabel(streamType As String) As String
        Select Case streamType
            Case StringTable.aug(-352512334)
                Return StringTable.aug(-352512271)

            Case StringTable.aug(-352512325)
                Return StringTable.aug(-352512355)

            Case Else
                Return StringTable.aug(-352512344)
        End Select
    End Function

    ''' <summary>
    ''' Tries three stream type keys in fixed priority and adds one selected command line for each
    ''' type with a non-empty URL; the first two keys are probed and accepted only when the numeric
    ''' result for the URL equals 200, the third gets a suffix before probing.
    ''' </summary>
    Private Function GetURLFromCanalPlusSelector(Source As JObject, videoTitle As String) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim fcp As StreamProviderSelector.FoundFileCommandLine = Nothing
        Dim foundFiles As New List(Of StreamProviderSelector.FoundFileCommandLine)

        ' Order matters: a failed TestStream further down leaves the loop with Exit For, so
        ' lower-priority types are skipped once a probe fails.
        Dim priorityArray As String() = New String() {StringTable.aug(-352512274), StringTable.aug(-352512299), StringTable.aug(-352512317)}

        For Each streamType As String In priorityArray
            ' CStr of a missing key is Nothing, which the IsNullOrEmpty test below treats like an
            ' empty value.
            Dim found As String = CStr(Source(streamType))

            If Not String.IsNullOrEmpty(found) Then
                If streamType = StringTable.aug(-352512274) Or streamType = StringTable.aug(-352512299) Then
                    Dim availableBandWidth As Double = 200
                    ' The result of Functions.cgs is converted with CDbl, so non-numeric text
                    ' throws; in GetURL that is caught and turns the whole result into Nothing.
                    Dim firstLiveStream As Boolean = availableBandWidth = CDbl(Functions.cgs(found, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 0, False, False, AddressHelper.ResolveAddress(StringTable.aug(-352579862)), Nothing))

                    If firstLiveStream Then
                        ' Accepted streams of the first two types are downloaded as Apple HTTP
                        ' Live Streaming with a resolved address passed along, and labelled with a
                        ' fixed quality rather than MapQualityLabel.
                        fcp = New StreamProviderSelector.FoundFileCommandLine(found, videoTitle, StringTable.aug(-352578159), DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Nothing, AddressHelper.ResolveAddress(StringTable.aug(-352579862)), True, Nothing, Nothing)
                        fcp.SetSelected(True)
                        fcp.SetQuality(StringTable.aug(-352578172))
                        foundFiles.Add(fcp)
                    End If
                ElseIf streamType = StringTable.aug(-352512317) Then
                    Dim availableBandWidth As Double = 200
                    ' The third type is probed and stored with the same fixed suffix appended,
                    ' matching GetStreamUrl, and is downloaded as Adobe HTTP Dynamic Streaming.
                    Dim firstLiveStream As Boolean = availableBandWidth = CDbl(Functions.cgs(found & StringTable.aug(-352512311), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 0, False, False, AddressHelper.ResolveAddress(StringTable.aug(-352579862)), Nothing))

                    If firstLiveStream Then
                        fcp = New StreamProviderSelector.FoundFileCommandLine(found & StringTable.aug(-352512311), videoTitle, StringTable.aug(-352573615), DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming, Nothing, AddressHelper.ResolveAddress(StringTable.aug(-352579862)), True, Nothing, Nothing)
                        fcp.SetSelected(True)
                        fcp.SetQuality(StringTable.aug(-352573506))
                        foundFiles.Add(fcp)
                    End If
                ElseIf found.StartsWith(StringTable.aug(-352566594)) Then
                    ' URLs with this prefix run the program at AppConfig.StoreFolderPath3 with the
                    ' escaped URL and the proxy description as arguments, and take their title
                    ' from the URL's file name.
                    fcp = New StreamProviderSelector.FoundFileCommandLine(found, Path.GetFileNameWithoutExtension(found), StringTable.aug(-352573615), New ProcessStartInfo(AppConfig.StoreFolderPath3, StringTable.aug(-352566937) & EscapeUrlForArgument(found) & StringTable.aug(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                    fcp.SetSelected(True)
                    fcp.SetQuality(MapQualityLabel(streamType))
                    foundFiles.Add(fcp)
                ElseIf Regex.IsMatch(found, StringTable.aug(-352513736)) Then
                    ' Matching URLs get two fixed substring replacements and a suffix; the title
                    ' uses the part before "?" so query text does not leak into the file name.
                    Dim replaceFor As String = found.Replace(StringTable.aug(-352513670), StringTable.aug(-352513719)).Replace(StringTable.aug(-352513664), StringTable.aug(-352513581)) & StringTable.aug(-352514012)
                    fcp = New StreamProviderSelector.FoundFileCommandLine(replaceFor, Path.GetFileNameWithoutExtension(replaceFor.Split("?"c)(0)), StringTable.aug(-352573601), New ProcessStartInfo(AppConfig.StoreFolderPath3, StringTable.aug(-352566937) & EscapeUrlForArgument(replaceFor) & StringTable.aug(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                    fcp.SetSelected(True)
                    fcp.SetQuality(MapQualityLabel(streamType))
                    foundFiles.Add(fcp)
                ElseIf found.StartsWith(StringTable.aug(-352513933)) Then
                    ' A stream that fails its probe gets one retry with a fixed replacement, but
                    ' only when it also starts with a narrower prefix; otherwise the whole loop
                    ' ends.
                    If Not TestStream(found) Then
                        If Not found.StartsWith(StringTable.aug(-352513923)) Then
                            Exit For
                        End If

                        found = found.Replace(StringTable.aug(-352513957), StringTable.aug(-352513970))

                        If Not TestStream(found) Then
                            Exit For
                        End If
                    End If

                    ' Runs the program at AppConfig.StoreFolderPath2; extraArgument is already set
                    ' because TestStream ran at least once in this branch.
                    fcp = New StreamProviderSelector.FoundFileCommandLine(found, Path.GetFileNameWithoutExtension(found), StringTable.aug(-352573615), New ProcessStartInfo(AppConfig.StoreFolderPath2, StringTable.aug(-352540127) & EscapeUrlForArgument(found) & StringTable.aug(-352566937) & extraArgument), Nothing, Nothing, Nothing)
                    fcp.SetSelected(True)
                    fcp.SetQuality(MapQualityLabel(streamType))
                    foundFiles.Add(fcp)
                End If
            End If
        Next

        Return foundFiles
    End Function

    ''' <summary>
    ''' Two-step lookup: downloads an entry document, reads a URL from a fixed JSON path, and
    ''' downloads that; Nothing at either step gives Nothing.
    ''' </summary>
    Public Shared Function GetFirstEntry() As JObject
        Dim entryDocument As JObject = DownloadJson(StringTable.aug(-352513864))
        If entryDocument Is Nothing Then
            Return Nothing
        End If

        Dim entryFile As JToken = entryDocument.SelectToken(StringTable.aug(-352513229))
        If entryFile Is Nothing Then
            Return Nothing
        End If

        Return DownloadJson(entryFile.Value(Of String)())
    End Function

    ''' <summary>
    ''' Returns Nothing for any failure, including empty text, invalid JSON or a top-level JSON
    ''' array, because DirectCast to JObject throws and the Catch swallows it.
    ''' </summary>
    Public Shared Function DownloadJson(url As String) As JObject
        Try
            Return DirectCast(DeserializeObject(Functions.cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, StringTable.aug(-352513271))), JObject)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Prefers the third priority stream type with its fixed suffix appended; falls back to another
    ''' type's value, which may be Nothing if that key is absent.
    ''' </summary>
    Public Shared Function GetStreamUrl(id As String) As String
        Dim info As JObject = FetchJsonInfo(id)
        If Not String.IsNullOrEmpty(CStr(info(StringTable.aug(-352512994))(StringTable.aug(-352513014))(StringTable.aug(-352512317)))) Then
            Return info(StringTable.aug(-352512994))(StringTable.aug(-352513014))(StringTable.aug(-352512317)).ToString() & StringTable.aug(-352512311)
        End If

        Return CStr(info(StringTable.aug(-352512994))(StringTable.aug(-352513014))(StringTable.aug(-352512334)))
    End Function

    Public Shared Function FetchJsonInfo(id As String) As JObject
        ' Same URL template as GetStreamsByIdentifier with the identifier fixed to the scheme's
        ' value; no status check is done, so callers get whatever object comes back.
        Dim searchReplayJson As String = Functions.cgs(String.Format(StringTable.aug(-352512511), StringTable.aug(-352512602), id), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        Return DirectCast(DeserializeObject(searchReplayJson), JObject)
    End Function

    ''' <summary>
    ''' Percent-encodes characters that would split or break a quoted command-line argument, so "a
    ''' b\"c" becomes "a%20b%22c"; the replacement texts contain none of the replaced characters, so
    ''' the order of replacements does not matter.
    ''' </summary>
    Private Shared Function EscapeUrlForArgument(url As String) As String
        Return url.Replace("\", "%5C").Replace("""", "%22").Replace(" ", "%20").Replace(vbTab, "%09").Replace(vbCr, "%0D").Replace(vbLf, "%0A")
    End Function

    ''' <summary>
    ''' Runs the external program against the link without a window and reports whether its standard
    ''' error contains a fixed marker; this blocks until the process exits.
    ''' </summary>
    Private Function TestStream(link As String) As Boolean
        If extraArgument Is Nothing Then
            extraArgument = Functions.cgx(StringTable.aug(-352513215))
        End If

        Dim proc As New Process()
        With proc
            .StartInfo.FileName = AppConfig.StoreFolderPath2
            .StartInfo.Arguments = StringTable.aug(-352540127) & EscapeUrlForArgument(link) & StringTable.aug(-352566937) & extraArgument & StringTable.aug(-352565446)
            .StartInfo.CreateNoWindow = True
            .StartInfo.ErrorDialog = False
            .StartInfo.UseShellExecute = False
            .StartInfo.RedirectStandardError = True
            .Start()
        End With

        ' Reading all of standard error before WaitForExit prevents a hang when the child fills
        ' the redirected error pipe and waits for it to drain.
        Dim errorOutput As String = proc.StandardError.ReadToEnd()
        proc.WaitForExit()
        Return errorOutput.Contains(StringTable.aug(-352540028))
    End Function

    ''' <summary>
    ''' Depth-first search: items with a nested child list are searched recursively, other items set
    ''' result when a nested field equals a fixed value; the loop stops as soon as result is
    ''' non-Nothing, so a non-Nothing value passed in stops the search after the first item.
    ''' </summary>
    Public Shared Sub FindFirstValue(selector As JToken, ByRef result As String)
        For Each item As JToken In selector
            If item(StringTable.aug(-352513128)) IsNot Nothing Then
                FindFirstValue(item(StringTable.aug(-352513128)), result)
            ElseIf CStr(item(StringTable.aug(-352530721))(StringTable.aug(-352513141))) = StringTable.aug(-352513036) Then
                result = CStr(item(StringTable.aug(-352530721))(StringTable.aug(-352530743)))
            End If

            If result IsNot Nothing Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles one catalogue node: downloads it when url is given, pushes its title onto titlePath,
    ''' dispatches on its type to one of three child handlers, and pops the title afterwards so the
    ''' path mirrors the recursion depth.
    ''' </summary>
    Public Shared Sub ParseMasterNode(worker As DownloadWorker, url As String, node As JObject, ByRef titlePath As List(Of String))
        Dim added As Boolean = False
        If url IsNot Nothing Then
            ' When url is given the passed node is ignored and replaced by the downloaded one; a
            ' failed download gives Nothing and the node is skipped silently.
            node = DownloadJson(url)
        End If
        If node Is Nothing Then
            Return
        End If

        Dim nodeType As String = node.SelectToken(StringTable.aug(-352530470)).Value(Of String)()
        Dim title As String = node.SelectToken(StringTable.aug(-352513070)).Value(Of String)()
        title = title.Replace(StringTable.aug(-352513076), StringTable.aug(-352523539))

        If url IsNot Nothing Then
            ' A title is pushed only when it differs, ignoring case, from the last entry: with
            ' titlePath ["Show"], a node titled "SHOW" adds nothing, while "Season 1" gives
            ' ["Show", "Season 1"].
            If titlePath.Count <= 0 OrElse Not String.Equals(title, titlePath(titlePath.Count - 1), StringComparison.OrdinalIgnoreCase) Then
                titlePath.Add(title)
                added = True
            End If
        End If

        Select Case nodeType
            Case StringTable.aug(-352530692)
                ParseTokenChildren(worker, url, node(StringTable.aug(-352513473)), titlePath)
            Case StringTable.aug(-352530888)
                ParseArrayEntries(worker, url, DirectCast(node(StringTable.aug(-352530898)), JArray), titlePath)
            Case StringTable.aug(-352513495)
                ParseNestedItems(worker, url, DirectCast(node(StringTable.aug(-352513505)), JArray), titlePath)
        End Select

        ' Pops only what this call pushed, keeping titlePath balanced for the caller's siblings.
        If added Then
            titlePath.RemoveAt(titlePath.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches each child by its type field: one type lists links followed without a parent url,
    ''' one lists entries handled like ParseArrayEntries, and one holds a single link to another
    ''' master node; other types are ignored.
    ''' </summary>
    Public Shared Sub ParseTokenChildren(worker As DownloadWorker, url As String, children As JToken, ByRef titlePath As List(Of String))
        For Each child As JToken In children
            Dim childType As String = child.Value(Of String)(StringTable.aug(-352572868))
            Select Case childType
                Case StringTable.aug(-352513521)
                    If child.SelectToken(StringTable.aug(-352530898)) IsNot Nothing Then
                        ParseArrayItems(worker, child.Value(Of JArray)(StringTable.aug(-352530898)), titlePath)
                    End If
                Case StringTable.aug(-352530888)
                    If child.SelectToken(StringTable.aug(-352530898)) IsNot Nothing Then
                        ParseArrayEntries(worker, url, child.Value(Of JArray)(StringTable.aug(-352530898)), titlePath)
                    End If
                Case StringTable.aug(-352513410)
                    Dim link As JToken = child.SelectToken(StringTable.aug(-352530851))
                    If link IsNot Nothing Then
                        ParseMasterNode(worker, link.Value(Of String)(), Nothing, titlePath)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Follows the link of every item; each recursive call downloads its own node and manages its
    ''' own title.
    ''' </summary>
    Public Shared Sub ParseArrayItems(worker As DownloadWorker, items As JArray, ByRef titlePath As List(Of String))
        For Each item As JToken In items
            Dim link As String = item.SelectToken(StringTable.aug(-352513425)).Value(Of String)()
            ParseMasterNode(worker, link, Nothing, titlePath)
        Next
    End Sub

    ''' <summary>
    ''' Stops at the first entry ProcessItem reports as final, so at most one path is reported per
    ''' entry list, while entries before it are still followed as links.
    ''' </summary>
    Public Shared Sub ParseArrayEntries(worker As DownloadWorker, url As String, entries As JArray, ByRef titlePath As List(Of String))
        For Each entry As JToken In entries
            If ProcessItem(worker, url, entry, titlePath) Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Items carrying a fixed key go through ProcessItem, whose result is ignored here, so every
    ''' item is processed; other items are followed through a link field.
    ''' </summary>
    Public Shared Sub ParseNestedItems(worker As DownloadWorker, url As String, items As JArray, ByRef titlePath As List(Of String))
        For Each item As JToken In items
            If item(StringTable.aug(-352513471)) IsNot Nothing Then
                ProcessItem(worker, url, item, titlePath)
            Else
                Dim link As String = item.Value(Of String)(StringTable.aug(-352530743))
                ParseMasterNode(worker, link, Nothing, titlePath)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Items of one fixed type end the walk for this branch: the current path is reported and True
    ''' is returned; any other item is followed as a link and False is returned.
    ''' </summary>
    Public Shared Function ProcessItem(worker As DownloadWorker, url As String, item As JToken, ByRef titlePath As List(Of String)) As Boolean
        Dim link As String = item.SelectToken(StringTable.aug(-352513425)).Value(Of String)()
        If item.Value(Of String)(StringTable.aug(-352572868)) <> StringTable.aug(-352513359) Then
            ParseMasterNode(worker, link, Nothing, titlePath)
            Return False
        End If

        ReportPathProgress(worker, url, titlePath)
        Return True
    End Function

    ''' <summary>
    ''' Reports nothing when url is Nothing, which happens for nodes passed in directly rather than
    ''' downloaded; otherwise the titles are joined with a fixed separator and sent with progress 0
    ''' and the url as a pair.
    ''' </summary>
    Public Shared Sub ReportPathProgress(worker As DownloadWorker, url As String, ByRef titlePath As List(Of String))
        If url IsNot Nothing Then
            Dim pathText As String = String.Join(StringTable.aug(-352568273), titlePath)
            worker.ReportProgress(0, New Tuple(Of String, String)(pathText, url))
        End If
    End Sub

End Class
End Namespace
