' Turns a video page address, a search term or a stream description into a list of
' FoundFileCommandLine entries, each naming a stream and the external program or downloader kind
' that fetches it. GetURL inspects the fetched page and picks one route: embedded stream
' descriptions, two XML config hosts, a hand-off meta marker, or scraping of linked XML files. The
' embedded-description route and GetURLFromSearch feed their stream addresses to ParseStreamList.
' ParseStreamList handles a page holding a player JSON pointer, a player API address, or older
' JSON formats, and may call itself once to follow a pointer. LanguageCode and EscapeArgument are
' shared helpers, and FetchJson wraps DownloadJson for JSON requests.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Captvty.Downloaders
Imports System.Xml.XPath
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace StreamProviders
''' <summary>
''' Stream provider chosen by the "arte:" scheme or by host suffix; it keeps no fields, so every
''' call works only from its arguments, and the Public Shared members can be used without an
''' instance.
''' </summary>
Public NotInheritable Class Arte : Inherits StreamProvider

    Public Overrides Function ToString() As String
        Return "Arte"
    End Function
    ''' <summary>
    ''' Matches only the exact string "arte:", so "ARTE:" or "arte" are not handled here.
    ''' </summary>
    Public Overrides Function HandlesThisScheme(ByVal e As String) As Boolean
        Return e = "arte:"
    End Function
    ''' <summary>
    ''' Up to ten search hits are requested, and each hit's url is expanded through ParseStreamList
    ''' into one combined list. Any exception, including a reply with no "videos" array, discards
    ''' everything gathered so far and returns Nothing.
    ''' </summary>
    Public Overrides Function GetURLFromSearch(ByVal e As String) As System.Collections.Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim all As New List(Of StreamProviderSelector.FoundFileCommandLine)
        ' The search term is the text after the last colon, so "arte:foo" searches for "foo",
        ' escaped for use in the query string.
        Dim video = Uri.EscapeDataString(e.Split(Chr(58)).Last)
        Try
            Dim sourceJSON As JObject
            ' The reply is cast to JObject, so a reply that is a JSON array throws and ends in the
            ' Catch below.
            sourceJSON = DirectCast(JsonConvert.DeserializeObject(cgs(String.Format("http://www.arte.tv/api/opa/v3/videos?limit=10&name={0}&offset=0", video), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)), JObject)
            For Each Item As JToken In sourceJSON("videos")
                all.AddRange(ParseStreamList(CStr(Item.Item("url"))))
            Next
            Return all
        Catch
        End Try
        Return Nothing
    End Function
    Public Overrides Function HandlesThisDomain(ByVal e As String) As Boolean
        Return e.EndsWith("arte.tv")
    End Function
    ''' <summary>
    ''' The route is chosen in a fixed order: first by stream-host markers in the page text, then by
    ''' host name, then by the hand-off meta marker, and last by scraping XML links. An empty page
    ''' returns Nothing at once.
    ''' </summary>
    Public Overrides Function GetURL(ByVal e As System.Uri) As System.Collections.Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim s As String = cgs(e.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(s) Then Return Nothing
        ' Embedded stream descriptions are read in two passes, HTML source elements and then
        ' script-embedded thumbnailer objects. Both passes share networklist, so an address found
        ' by either is parsed once, and every batch after the first is marked alternate.
        If s.Contains("streaming.arte.tv") Or s.Contains("download.arte.tv") Or s.Contains("hls.arte.tv") Then
            Try
                Dim results As New List(Of StreamProviderSelector.FoundFileCommandLine)
                Dim networksegment As String = Nothing
                Dim networklist As New List(Of String)
                Dim allresults As List(Of StreamProviderSelector.FoundFileCommandLine)


                'html5 Method
                Dim document As New HtmlAgilityPack.HtmlDocument()
                document.LoadHtml(s)
                ' One Try wraps the whole loop, so a source element lacking both title attributes
                ' or both address attributes stops the remaining source elements, while the flash
                ' pass below still runs.
                Try
                    Dim ddd As HtmlAgilityPack.HtmlNodeCollection = document.DocumentNode.SelectNodes("//source")
                    If ddd IsNot Nothing Then
                        For Each source In ddd
                            Try
                                Dim showname = source.Attributes("data-video-title").Value
                            Catch
                                Dim showname = source.Attributes("data-title").Value
                            End Try
                            Try
                                ' The address comes from the first attribute, or from the second
                                ' when reading the first throws.
                                networksegment = source.Attributes("streaming.arte.tv").Value
                            Catch
                                networksegment = source.Attributes("download.arte.tv").Value
                            End Try
                            ' Decoding &amp; before the duplicate check makes the encoded and
                            ' plain forms of one URL compare equal.
                            networksegment = networksegment.Replace("&amp;", "&")
                            ' The first distinct address supplies the main entries. Once
                            ' networklist holds any item, later batches are marked alternate, even
                            ' when the first parse returned no entries.
                            If Not networklist.Contains(networksegment) Then
                                allresults = ParseStreamList(networksegment)
                                If networklist.Count > 0 Then
                                    For Each result In allresults
                                        result.MarkAsAlternate()
                                    Next
                                End If
                                networklist.Add(networksegment)
                                results.AddRange(allresults)
                            End If
                        Next
                    End If
                Catch
                End Try
                'flashplayer method
                Try
                    ' Each match lazily captures the brace-delimited object after the thumbnailer
                    ' key; with no matches the pass is skipped and the HTML results are returned.
                    Dim thumbnailMatches As MatchCollection = Regex.Matches(s, "'videothumbnailerData\'?,?\s?:\s?({.+?})", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                    If thumbnailMatches.Count = 0 Then Exit Try
                    For Each m As Match In thumbnailMatches
                        Dim showname = Regex.Match(m.Groups(0).Value, "'videothumbnailerData\'?,?\s?:\s?({.+?title\'?,?\s?:\s?\'(.+?)\')", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Groups(1).Value
                        ' The first capture group of this pattern is taken, then percent-decoded
                        ' and &amp;-decoded so it compares equal to forms already stored by the
                        ' HTML pass.
                        networksegment = Regex.Match(m.Groups(0).Value, "'videothumbnailerData\'?,?\s?:\s?({.+?url\'?,?\s?:\s?\'(.+?)\')", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Groups(1).Value
                        networksegment = Uri.UnescapeDataString(networksegment)
                        networksegment = networksegment.Replace("&amp;", "&")
                        ' Candidates ending in that encoded tail without the other encoded marker
                        ' are skipped, as are addresses either pass has already parsed.
                        If (networksegment.EndsWith("%2F%22%7D") AndAlso Not networksegment.Contains("%22%7B%22")) Or networklist.Contains(networksegment) Then Continue For
                        allresults = ParseStreamList(networksegment)
                        If networklist.Count > 0 Then
                            For Each result In allresults
                                result.MarkAsAlternate()
                            Next
                        End If
                        networklist.Add(networksegment)
                        results.AddRange(allresults)
                    Next
                Catch
                End Try

                ' An empty list still counts as a handled result here; Nothing comes only from an
                ' exception that escapes the inner Catch blocks.
                Return results
            Catch

            End Try
            Return Nothing
        ElseIf e.Host.EndsWith("ddl.arte.tv") Then
            ' The config path is taken from the page, e.g. "config_path=/a/b.xml" gives
            ' "/a/b.xml". It is joined to the fixed host with "?v20" appended. When nothing
            ' matches, the path is empty.
            s = Regex.Match(s, "config_path=(.+?\.xml)").Groups(1).Value
            Try
                Dim url As String = "http://ddl.arte.tv" & s & "?v20"
                Dim response As String = cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
                Using reader As New StringReader(response)
                    ' DTD processing is set to Ignore, so a DOCTYPE in the response does not stop
                    ' parsing.
                    Dim xpathdoc = New XPathDocument(XmlReader.Create(reader, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore}))
                    Dim xpathite As XPathNodeIterator = xpathdoc.CreateNavigator().Select("//video")

                    If xpathite.MoveNext Then
                        ' Only the first video node is used. The name comes from the part before
                        ' "?", so ".../clip.mp4?t=1" gives "clip". &amp; is decoded only in the
                        ' command argument, not in the listed URL.
                        Return New List(Of StreamProviderSelector.FoundFileCommandLine)({New StreamProviderSelector.FoundFileCommandLine(xpathite.Current.Value, Path.GetFileNameWithoutExtension(xpathite.Current.Value.Split("?")(0)), "Download", New ProcessStartInfo(AppConfig.StoreFolderPath2, "--continue """ & EscapeArgument(xpathite.Current.Value.Replace("&amp;", "&")) & """"), Nothing, Nothing, Nothing)})
                    End If
                End Using
            Catch
            End Try
            Return Nothing
        ElseIf e.Host.EndsWith("liveweb.arte.tv") Then
            s = Regex.Match(s, "config_path=(.+?\.xml)").Groups(1).Value
            Try
                Dim url As String = "http://liveweb.arte.tv" & s & "?v20"
                Dim response As String = cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
                Using reader As New StringReader(response)
                    Dim xpathdoc = New XPathDocument(XmlReader.Create(reader, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore}))
                    ' Unlike the ddl branch, the first url element rather than video supplies the
                    ' address; the name and command are built the same way.
                    Dim xpathite As XPathNodeIterator = xpathdoc.CreateNavigator().Select("//url")

                    If xpathite.MoveNext Then
                        Return New List(Of StreamProviderSelector.FoundFileCommandLine)({New StreamProviderSelector.FoundFileCommandLine(xpathite.Current.Value, Path.GetFileNameWithoutExtension(xpathite.Current.Value.Split("?")(0)), "Download", New ProcessStartInfo(AppConfig.StoreFolderPath2, "--continue """ & EscapeArgument(xpathite.Current.Value.Replace("&amp;", "&")) & """"), Nothing, Nothing, Nothing)})
                    End If
                End Using
            Catch
            End Try
            Return Nothing
        ElseIf s.Contains("og:dailymotion_id") Then
            Return Nothing ' Pass to DM support
        Else
            ' The page's description meta becomes ultimatename, is passed through cgx, and is
            ' appended to every download command this branch builds.
            Dim ultimatename = Regex.Match(s, "<meta name=""description"" content=""(.+?)""").Groups(1).Value


            ultimatename = cgx(ultimatename)

            Dim results As New List(Of StreamProviderSelector.FoundFileCommandLine)
            ' Every matching XML link is percent-decoded, loaded directly by address, and probed
            ' for two quality variants.
            For Each matc As Match In Regex.Matches(s, "http:\/\/arte\.vo\.llnwd[^""]+\.xml")
                s = matc.Groups(0).Value
                If String.IsNullOrEmpty(s) Then Return Nothing
                s = Uri.UnescapeDataString(s)
                ' For each suffix the config is searched for a url element with quality "hd001" or
                ' "hdVO". A failure in one variant is swallowed and the next is tried.
                For Each an In {"001", "VO"}
                    Try
                        Dim xpathdoc As XPathDocument
                        Using xmlSource As XmlReader = XmlReader.Create(s, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore})
                            xpathdoc = New XPathDocument(xmlSource)
                        End Using

                        Dim xpathnavi As XPathNavigator = xpathdoc.CreateNavigator
                        Dim xpathite As XPathNodeIterator = xpathnavi.Select("//url[@quality='hd" & an & "']")
                        If xpathite.MoveNext Then
                            Dim url As String = xpathite.Current.Value


                            ' The address found is fetched and parsed as a second XML document,
                            ' which holds the title and the actual stream addresses.
                            Dim request As String = cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
                            Using reader As New StringReader(request)
                                xpathdoc = New XPathDocument(XmlReader.Create(reader, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore}))
                                xpathnavi = xpathdoc.CreateNavigator()
                                ' The first meta element's text becomes a title prefix with a
                                ' trailing "-", so "Show" gives "Show-". With no meta element this
                                ' access throws, and the Catch skips the variant.
                                Dim title As String = xpathnavi.SelectSingleNode("//meta").Value
                                If Not String.IsNullOrEmpty(title) Then
                                    title = title & "-"
                                End If

                                ' A geoblocking or live-player marker, here or in an address
                                ' below, returns Nothing for the whole call and drops entries
                                ' already collected from earlier links.
                                If xpathnavi.InnerXml.Contains("<geoblocking") OrElse xpathnavi.InnerXml.Contains("<LivePlayerInfo ") Then Return Nothing
                                ' Both the urlHd address and the url with quality "hd" are added
                                ' when present, so each link can yield up to four entries across
                                ' the two suffixes.
                                xpathite = xpathnavi.Select("//urlHd")
                                If xpathite.MoveNext Then
                                    If xpathite.Current.Value.Contains("geoblock") Then
                                        Return Nothing
                                    Else
                                        ' The listed name keeps the file extension in this branch,
                                        ' e.g. "Show-clip.mp4", unlike the XML-host branches,
                                        ' which strip it.
                                        results.Add(New StreamProviderSelector.FoundFileCommandLine(xpathite.Current.Value, title & Path.GetFileName(xpathite.Current.Value.Split("?")(0)), "Download", New ProcessStartInfo(AppConfig.StoreFolderPath2, "--continue """ & EscapeArgument(xpathite.Current.Value) & """" & EscapeArgument(ultimatename)), Nothing, Nothing, Nothing))
                                    End If
                                End If
                                xpathite = xpathnavi.Select("//url[@quality='hd']")
                                If xpathite.MoveNext Then
                                    If xpathite.Current.Value.Contains("geoblock") Then
                                        Return Nothing
                                    Else
                                        results.Add(New StreamProviderSelector.FoundFileCommandLine(xpathite.Current.Value, title & Path.GetFileName(xpathite.Current.Value.Split("?")(0)), "Download", New ProcessStartInfo(AppConfig.StoreFolderPath2, "--continue """ & EscapeArgument(xpathite.Current.Value) & """" & EscapeArgument(ultimatename)), Nothing, Nothing, Nothing))
                                    End If
                                End If
                            End Using
                        End If
                    Catch
                    End Try
                Next
            Next
            ' Entries from every link and both suffixes accumulate in one list; it may be empty
            ' when nothing matched.
            Return results
        End If
    End Function
    ''' <summary>
    ''' The input is a page address carrying a marker from the string table, a player API address,
    ''' or another JSON address. The first kind is rewritten into a player config address and then
    ''' handled as one of the others. Most failures return an empty list, but an empty legacy fetch
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function ParseStreamList(ByVal e As String) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim results As New List(Of StreamProviderSelector.FoundFileCommandLine)
        If e.Contains(StringTable.GetString(-352506317)) Then
            Dim page As String = cgs(e, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
            If String.IsNullOrEmpty(page) Then
                Return results
            End If
            ' The page must be JSON with a videoJsonPlayer member, whose text form is embedded
            ' into the config address. An empty page or a missing member gives the empty list.
            Dim playerData As JToken = JToken.Parse(page).SelectToken("$.videoJsonPlayer")
            If playerData Is Nothing Then
                Return results
            End If
            e = String.Format("http://player.arte.tv/config/index.php?json_url={0}", playerData)
        End If
        If e.Contains("arte.tv/player/") Then
            ' A fixed suffix from the string table is appended before the request; a failed
            ' request returns the empty list.
            e &= StringTable.GetString(-352506178)
            Dim token = FetchJson(e)
            If token Is Nothing Then
                Return results
            End If
            Dim avp As JToken = token.SelectToken("$.data.attributes.streams")
            ' LoFi qualities are dropped. The rest sort by version, then by media type in the
            ' order http, hls, rtmp, then by bitrate and slot descending. An unknown media type
            ' gets index -1 and so sorts before http.
            Dim ava As IOrderedEnumerable(Of JToken) = From q In avp Where Not q.Value(Of String)("quality").Contains("LoFi") Order By q.SelectToken("$.versions.eStat.st"), Array.IndexOf({"http", "hls", "rtmp"}, q.Value(Of String)("mediaType")), q.SelectToken("bitrate") Descending, q.SelectToken("slot") Descending
            ' Streams sharing version, language, media type, bitrate and slot are grouped. GroupBy
            ' keeps first-seen order, and each group's first item, the highest ranked, is the one
            ' used.
            Dim ava2 = ava.GroupBy(Function(q) New With {Key .Version = q.SelectToken("$.versions.eStat.st"), Key .Language = q.SelectToken(StringTable.GetString(-352505022)), Key .MediaType = q.SelectToken("mediaType"), Key .Bitrate = q.SelectToken("bitrate"), Key .Slot = q.SelectToken("slot")})
            ' A second JSON document, found at a path from the table, supplies the file extension
            ' and an optional name. For example, extension "mp4" with name "x" gives "mp4-x" as
            ' the first part of each entry name.
            Dim vide As JToken = FetchJson(Newtonsoft.Json.Linq.Extensions.Value(Of String)(token.SelectToken(StringTable.GetString(-352506225))))
            Dim exti = vide.SelectToken("$.videos[0].extension")
            Dim nams As String = vide.SelectToken("$..plusurl[0].name")
            If Not String.IsNullOrEmpty(nams) Then
                exti = String.Format("{0}-{1}", exti, nams)
            End If

            For Each i In ava2
                Dim q = i.First()
                ' The raw language string labels the entry, while LanguageCode turns it into the
                ' subtitle uid.
                Dim language As String = q.Value(Of String)(StringTable.GetString(-352505022))
                Dim subtitleCode As String = LanguageCode(language)
                Dim w = q.Value(Of Int32)("width")
                ' The slot field fills h, which names and descriptions print as the second
                ' dimension, e.g. width 1280 and slot 720 give "(1280x720)".
                Dim h = q.Value(Of Int32)("slot")
                Dim bitr = q.Value(Of Int32)("bitrate")
                Dim host As String
                Dim u As String = q.Value(Of String)("url")

                ' Media types other than rtmp, http and hls add no entries.
                Select Case CStr(q.SelectToken("mediaType"))
                    Case "rtmp"
                        host = StringTable.GetString(-352507610)
                        ' The same command-line text serves as the entry's address and as the
                        ' program's arguments, with streamer and url quote-escaped.
                        Dim commandline = String.Format(StringTable.GetString(-352551618), EscapeArgument(q.Value(Of String)("streamer")), EscapeArgument(u))
                        Dim psi As New ProcessStartInfo(AppConfig.StoreFolderPath2, String.Format("{0}", commandline))
                        Dim res As New StreamProviderSelector.FoundFileCommandLine(commandline, String.Format(StringTable.GetString(-352507634), exti, language, w, h, bitr), "Download", psi, Nothing, Nothing, Nothing)
                        res.SetHasSub(True)
                        res.SetUid(subtitleCode)
                        res.SetFormatDescription(String.Format("{0} ({1}x{2}) {3}", host, w, h, bitr))
                        results.Add(res)
                    Case "http"
                        host = StringTable.GetString(-352507569)
                        ' Plain http streams go to the program at AppConfig.StoreFolderPath3, with
                        ' the proxy description in its arguments; the entry's address is the raw
                        ' url.
                        Dim psi As New ProcessStartInfo(AppConfig.StoreFolderPath3, String.Format(StringTable.GetString(-352507467), EscapeArgument(u), StringTable.GetString(-352564900), ProxySettings.GetProxyDescription()))
                        Dim res As New StreamProviderSelector.FoundFileCommandLine(u, String.Format(StringTable.GetString(-352507634), exti, language, w, h, bitr), "http", psi, Nothing, Nothing, Nothing)
                        res.SetHasSub(True)
                        res.SetUid(subtitleCode)
                        res.SetFormatDescription(String.Format("{0} ({1}x{2}) {3}", host, w, h, bitr))
                        results.Add(res)
                    Case "hls"
                        host = StringTable.GetString(-352507496)
                        ' Each hls playlist is expanded into its variants. A null or empty variant
                        ' list skips this group through Continue For on the outer loop.
                        Dim hls As New AppleHTTPLiveStreaming(u, Nothing, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
                        Dim list As List(Of Tuple(Of Int32, Size)) = hls.GetVariantStreams()
                        If list Is Nothing OrElse list.Count = 0 Then Continue For
                        ' Variants run from the highest Item1 down, and ones with an empty size
                        ' are skipped. Item1 is divided by 1000 with integer division, so 2500999
                        ' gives 2500.
                        For Each item As Tuple(Of Int32, Size) In list.OrderByDescending(Function(ee) ee.Item1)
                            If item.Item2 = Size.Empty Then Continue For
                            bitr = item.Item1 \ 1000
                            Dim commandline = String.Format(StringTable.GetString(-352507519), u, item.Item1)
                            w = item.Item2.Width
                            h = item.Item2.Height
                            ' These entries carry a downloader kind and the resolved address
                            ' instead of a ProcessStartInfo.
                            Dim res As New StreamProviderSelector.FoundFileCommandLine(commandline, String.Format(StringTable.GetString(-352507634), exti, language, w, h, bitr), StringTable.GetString(-352578159), DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Nothing, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), False, Nothing, Nothing)
                            res.SetHasSub(True)
                            res.SetUid(subtitleCode)
                            res.SetFormatDescription(String.Format("{0} ({1}x{2}) {3}", host, w, h, bitr))
                            results.Add(res)
                        Next item
                End Select
            Next
        Else
            ' wgetCheck caches a one-time probe of the download program for rtmp streams across
            ' both passes. UseDefault means untested, True means the probe failed and rtmp streams
            ' are skipped, and False means they are listed.
            Dim wgetCheck As TriState = TriState.UseDefault
            Try
                ' There are at most two passes. The second runs only when the first finds a
                ' non-empty follow-up value and rewrites e; otherwise Exit For ends the loop.
                For o As Int32 = 0 To 1
                    Dim jsn As String = cgs(e, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
                    If String.IsNullOrEmpty(jsn) Then
                        ' An empty response returns Nothing rather than the list, which also drops
                        ' entries from the first pass.
                        Return Nothing
                    End If
                    Dim token As JToken = JToken.Parse(jsn)
                    Dim singledata As JToken = token.SelectToken("$.videoJsonPlayer")
                    If singledata IsNot Nothing Then
                        ' A videoJsonPlayer member is followed by one recursive call on the config
                        ' address. Any non-Nothing list, even an empty one, is returned as-is, and
                        ' the formats below are skipped.
                        Dim newres As List(Of StreamProviderSelector.FoundFileCommandLine) = ParseStreamList(String.Format("http://player.arte.tv/config/index.php?json_url={0}", singledata))
                        If newres IsNot Nothing Then Return newres
                    End If

                    If token("VIQ") IsNot Nothing Then 'MyCulture
                        Dim languageVersion = token("VIQ")(StringTable.GetString(-352507405)).ToString.Replace("FR_", "")
                        Dim showname As String = CStr(token("VIQ")(StringTable.GetString(-352507410)))
                        ' VB binds And before Or, so this keeps mp4 entries, and flv entries only
                        ' when AddressHelper.DetectRegion is True. Entries are ordered by the
                        ' first number in VRA, descending: "12-3-4_5-6-7_ab640x360_" sorts by 12.
                        ' A VRA without that pattern makes CInt throw, which ends all parsing
                        ' through the outer Catch.
                        For Each vid As JObject In token("VIQ")("VSR").Where(Function(q) CStr(q("VMT")) = "mp4" Or CStr(q("VMT")) = "flv" And AddressHelper.DetectRegion()).OrderByDescending(Function(jo As JObject) CInt(Regex.Match(jo.Value(Of String)("VRA"), "(\d+)-(\d+)-(\d+)_(\d+)-(\d+)-(\d+)_(.+?)(\d+)x(\d+)(_|\.)", RegexOptions.IgnoreCase).Groups(1).Value))
                            Dim lang As String = CStr(vid(StringTable.GetString(-352545232)))
                            Dim url As String = CStr(vid("VRA"))
                            Dim res As String = Nothing
                            ' Quality codes map to labels from the table; an unlisted code leaves
                            ' res as Nothing.
                            Select Case CStr(vid("VQU"))
                                Case StringTable.GetString(-352507448)
                                    res = StringTable.GetString(-352507855)
                                Case StringTable.GetString(-352507869)
                                    res = StringTable.GetString(-352507864)
                                Case StringTable.GetString(-352507878)
                                    res = StringTable.GetString(-352507864)
                                Case StringTable.GetString(-352507901)
                                    res = StringTable.GetString(-352507896)
                            End Select
                            ' Despite its name, this holds the same leading number used as the
                            ' sort key, e.g. "12" for the example above.
                            Dim dimensions As String = Regex.Match(url, "(\d+)-(\d+)-(\d+)_(\d+)-(\d+)-(\d+)_(.+?)(\d+)x(\d+)(_|\.)", RegexOptions.IgnoreCase).Groups(1).Value
                            Dim kind As String
                            Dim psi As ProcessStartInfo
                            ' flv entries download through AppConfig.StoreFolderPath2. The listed
                            ' address is rewritten only after the command is built, so the command
                            ' keeps the original. Other entries use AppConfig.StoreFolderPath3
                            ' with the proxy description.
                            If CStr(vid("VMT")) = "flv" Then
                                kind = "Download"
                                psi = New ProcessStartInfo(AppConfig.StoreFolderPath2, "--continue """ & EscapeArgument(url) & """")
                                url = url.Replace(StringTable.GetString(-352507781), StringTable.GetString(-352507797))
                            Else
                                kind = "http"
                                psi = New ProcessStartInfo(AppConfig.StoreFolderPath3, """" & EscapeArgument(url) & StringTable.GetString(-352505718) & ProxySettings.GetProxyDescription())
                            End If
                            Dim r As New StreamProviderSelector.FoundFileCommandLine(url, String.Format(StringTable.GetString(-352507809), showname, lang, res, dimensions), kind, psi, Nothing, Nothing, Nothing)
                            r.applysubname(lang)
                            r.SetHasSub(True)
                            r.SetUid(LanguageCode(lang))
                            r.SetFormatDescription(String.Format(StringTable.GetString(-352507722), kind.ToUpper(), res.Replace("x"c, "×"c), dimensions))
                            results.Add(r)
                        Next

                        ' Fetched again with & written as &amp;.
                        jsn = cgs(e.Replace("&", "&amp;"), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
                        ' The re-fetched text is parsed as a JSON object, and its rtmp streams are
                        ' listed after the VIQ entries.
                        Dim player As JObject = DirectCast(JsonConvert.DeserializeObject(jsn), JObject)
                        Try
                            If wgetCheck = TriState.True Then Exit Try
                            ' A stream qualifies when it is rtmp and a table-named integer field
                            ' is above 2; streams run highest bitrate first. Each stream is a
                            ' property whose first child holds the data.
                            For Each stream As JToken In player("videoJsonPlayer")("VSR").Where(Function(jp As JProperty) jp.Children().First().Value(Of Integer)(StringTable.GetString(-352504951)) > 2 AndAlso jp.Children().First().Value(Of String)("mediaType") = "rtmp").OrderByDescending(Function(jp As JProperty) jp.Children().First().Value(Of Integer)("bitrate"))
                                Dim streamData As JToken = DirectCast(stream, JProperty).Children().First()
                                Dim streamUrl As String = streamData("streamer").ToString() & streamData("url").ToString()
                                streamUrl = streamUrl.Replace(StringTable.GetString(-352507781), StringTable.GetString(-352507797))
                                ' Before the first rtmp entry, the program runs once with a probe
                                ' argument. Standard error is read fully before waiting, which
                                ' avoids the stall that waiting first can cause when the pipe
                                ' fills. If the error text lacks the marker, wgetCheck becomes
                                ' True and all rtmp entries are skipped, on this pass and the
                                ' next.
                                If wgetCheck = TriState.UseDefault Then
                                    Using check As New Process
                                    check.StartInfo.FileName = AppConfig.StoreFolderPath2
                                    check.StartInfo.Arguments = "--continue """ & EscapeArgument(streamUrl) & StringTable.GetString(-352507762)
                                    check.StartInfo.CreateNoWindow = True
                                    check.StartInfo.ErrorDialog = False
                                    check.StartInfo.UseShellExecute = False
                                    check.StartInfo.RedirectStandardError = True
                                    check.Start()
                                    Dim errorText As String = check.StandardError.ReadToEnd()
                                    check.WaitForExit()
                                    If Not errorText.Contains(StringTable.GetString(-352540028)) Then
                                        wgetCheck = TriState.True
                                        Exit Try
                                    End If
                                    End Using
                                    wgetCheck = TriState.False
                                End If
                                ' Dimensions join width and slot through a table format, while
                                ' bitrate and language are read as plain strings.
                                Dim dimensions As String = String.Format(StringTable.GetString(-352507653), streamData.Value(Of String)("width"), streamData.Value(Of String)("slot"))
                                Dim bitrate As String = streamData.Value(Of String)("bitrate")
                                Dim lang As String = streamData.Value(Of String)(StringTable.GetString(-352507675))
                                ' The concatenated streamer and url address is both the listed
                                ' address and the quoted download argument.
                                Dim r As New StreamProviderSelector.FoundFileCommandLine(streamUrl, String.Format(StringTable.GetString(-352507809), showname, lang, dimensions, bitrate), "Download", New ProcessStartInfo(AppConfig.StoreFolderPath2, "--continue """ & EscapeArgument(streamUrl) & """"), Nothing, Nothing, Nothing)
                                r.applysubname(lang)
                                r.SetHasSub(True)
                                r.SetUid(LanguageCode(lang))
                                r.SetFormatDescription(String.Format(StringTable.GetString(-352507685), dimensions.Replace("x"c, "×"c), bitrate))
                                results.Add(r)
                            Next
                        Catch
                        End Try
                        Try
                            ' The first property of a table-named VIQ member decides the next
                            ' pass. A non-empty value rewrites delimited parts of e using the
                            ' value and its last character. An empty value or a missing member
                            ' stops the loop.
                            With DirectCast(token("VIQ")(StringTable.GetString(-352507079)).First, JProperty)
                                If Not String.IsNullOrEmpty(CStr(.Value)) Then
                                    e = e.Replace(StringTable.GetString(-352557445) & token("VIQ")(StringTable.GetString(-352507117)).ToString & StringTable.GetString(-352557445), StringTable.GetString(-352557445) & CStr(.Value.ToString().Last()) & StringTable.GetString(-352557445)).Replace(token("VIQ")(StringTable.GetString(-352507111)).ToString, .Value.ToString)
                                Else
                                    Exit For
                                End If
                            End With
                        Catch
                            Exit For
                        End Try
                    ElseIf token("videoJsonPlayer") IsNot Nothing Then 'New Version
                        Dim languageVersion = token("videoJsonPlayer")(StringTable.GetString(-352507405)).ToString.Replace("FR_", "")
                        Dim showname As String = CStr(token("videoJsonPlayer")(StringTable.GetString(-352507410)))
                        ' Candidates are VSR properties whose names fit the pattern, such as
                        ' "HTTP_MP4_SQ_1" or "R_MP4_EQ_2". Each is taken as its first child object
                        ' and pre-sorted by a table-named integer.
                        Dim candidates = token("videoJsonPlayer")("VSR").Where(Function(jp As JProperty) Regex.IsMatch(jp.Name, "(HTTP|R)_MP4_(SQ|MQ|HQ|EQ|.?L)_(1|2|3|4)")).Select(Function(jt) jt.First).OrderBy(Function(jo As JObject) jo.Value(Of Integer)(StringTable.GetString(-352504951)))
                        ' Candidates are then sorted by bitrate descending. LINQ ordering is
                        ' stable, so ties keep the pre-sort order. A bitrate of 0 or less falls
                        ' back to the URL's leading number when the URL holds a table marker, and
                        ' to 0 otherwise.
                        Dim ordered = candidates.OrderByDescending(Function(jo As JObject) As JToken
                                                                       Dim key As JToken
                                                                       If jo.Value(Of Integer)("bitrate") > 0 Then
                                                                           key = jo("bitrate")
                                                                       Else
                                                                           key = If(jo.Value(Of String)("url").Contains(StringTable.GetString(-352504872)), CInt(Regex.Match(jo.Value(Of String)("url"), "(\d+)-(\d+)-(\d+)_(\d+)-(\d+)-(\d+)_(.+?)(\d+)x(\d+)(_|\.)", RegexOptions.IgnoreCase).Groups(1).Value), 0)
                                                                       End If
                                                                       Return key
                                                                   End Function)
                        For Each videoContainer As JObject In ordered
                            Dim url As String = CStr(videoContainer("url"))
                            Dim lang As String = videoContainer(StringTable.GetString(-352507675)).ToString
                            Dim dimensions As String = Nothing
                            Dim bitrate As String
                            Dim r As StreamProviderSelector.FoundFileCommandLine
                            Try
                                ' Width and slot are joined by a table separator. If either field
                                ' is missing, ToString on Nothing throws, and the quality code
                                ' picks a fallback label instead.
                                dimensions = videoContainer("width").ToString & StringTable.GetString(-352568788) & videoContainer("slot").ToString
                            Catch
                                Select Case CStr(videoContainer(StringTable.GetString(-352507129)))
                                    Case StringTable.GetString(-352507869)
                                        dimensions = StringTable.GetString(-352507864)
                                    Case StringTable.GetString(-352507878)
                                        dimensions = StringTable.GetString(-352507864)
                                    Case StringTable.GetString(-352507901)
                                        dimensions = StringTable.GetString(-352507896)
                                    Case StringTable.GetString(-352507448)
                                        dimensions = StringTable.GetString(-352507864)
                                End Select
                            End Try
                            ' The bitrate text is the URL's leading number only when the URL
                            ' carries the table marker; otherwise it is Nothing.
                            bitrate = If(url.Contains(StringTable.GetString(-352504872)), Regex.Match(url, "(\d+)-(\d+)-(\d+)_(\d+)-(\d+)-(\d+)_(.+?)(\d+)x(\d+)(_|\.)", RegexOptions.IgnoreCase).Groups(1).Value, Nothing)
                            ' These entries always download through AppConfig.StoreFolderPath3 as
                            ' kind "http", whatever prefix the VSR name has.
                            r = New StreamProviderSelector.FoundFileCommandLine(url, String.Format(StringTable.GetString(-352507809), showname, lang, dimensions, bitrate).Replace(StringTable.GetString(-352507023), Nothing), "http", New ProcessStartInfo(AppConfig.StoreFolderPath3, """" & EscapeArgument(url) & StringTable.GetString(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                            r.applysubname(lang)
                            r.SetHasSub(True)
                            r.SetUid(LanguageCode(lang))
                            r.SetFormatDescription(String.Format(StringTable.GetString(-352507009), dimensions.Replace("x"c, "×"c), bitrate))
                            results.Add(r)
                        Next
                        Try
                            ' A non-empty first property value of a table-named member becomes the
                            ' whole address for the second pass; an empty or missing value ends
                            ' the loop.
                            With DirectCast(token("videoJsonPlayer")(StringTable.GetString(-352507079)).First, JProperty)
                                If Not String.IsNullOrEmpty(CStr(.Value)) Then
                                    e = CStr(.Value)
                                Else
                                    Exit For
                                End If
                            End With
                        Catch
                            Exit For
                        End Try
                    End If
                Next
            Catch
            End Try
        End If
        ' Partial results survive an exception in the legacy branch, because the outer Catch falls
        ' through to here.
        Return results
    End Function
    ''' <summary>
    ''' Maps a language label to a subtitle code through a fixed table, in which several labels
    ''' share one code. An unlisted label is returned as is. When it fits a table pattern, some
    ''' substrings are replaced first and each "]" becomes ")".
    ''' </summary>
    Private Shared Function LanguageCode(ByVal e As String) As String
        Dim s As String = e
        Select Case s
            Case StringTable.GetString(-352507043)
                Return StringTable.GetString(-352508565)
            Case StringTable.GetString(-352507061)
                Return StringTable.GetString(-352508599)
            Case StringTable.GetString(-352506955)
                Return StringTable.GetString(-352508525)
            Case StringTable.GetString(-352506969)
                Return StringTable.GetString(-352508421)
            Case StringTable.GetString(-352506986)
                Return StringTable.GetString(-352508472)
            Case StringTable.GetString(-352507007)
                Return StringTable.GetString(-352508905)
            Case StringTable.GetString(-352506994)
                Return StringTable.GetString(-352508599)
            Case StringTable.GetString(-352506885)
                Return StringTable.GetString(-352508421)
            Case StringTable.GetString(-352506907)
                Return StringTable.GetString(-352508913)
            Case StringTable.GetString(-352506926)
                Return StringTable.GetString(-352508841)
            Case StringTable.GetString(-352506913)
                Return StringTable.GetString(-352508761)
            Case StringTable.GetString(-352506936)
                Return StringTable.GetString(-352508681)
            Case StringTable.GetString(-352507334)
                Return StringTable.GetString(-352508712)
            Case StringTable.GetString(-352507356)
                Return StringTable.GetString(-352508126)
            Case StringTable.GetString(-352507374)
                Return StringTable.GetString(-352508160)
            Case StringTable.GetString(-352507364)
                Return StringTable.GetString(-352508056)
            Case StringTable.GetString(-352507378)
                Return StringTable.GetString(-352508069)
            Case StringTable.GetString(-352507271)
                Return StringTable.GetString(-352507994)
            Case StringTable.GetString(-352507288)
                Return StringTable.GetString(-352507913)
            Case StringTable.GetString(-352507311)
                Return StringTable.GetString(-352507921)
            Case StringTable.GetString(-352507326)
                Return StringTable.GetString(-352507994)
            Case StringTable.GetString(-352507316)
                Return StringTable.GetString(-352508367)
            Case StringTable.GetString(-352507208)
                Return StringTable.GetString(-352508396)
            Case StringTable.GetString(-352507228)
                Return StringTable.GetString(-352508293)
            Case StringTable.GetString(-352507219)
                Return StringTable.GetString(-352508332)
            Case StringTable.GetString(-352507238)
                Return StringTable.GetString(-352508233)
            Case StringTable.GetString(-352507261)
                Return StringTable.GetString(-352508241)
            Case StringTable.GetString(-352507252)
                Return StringTable.GetString(-352508174)
            Case StringTable.GetString(-352507143)
                Return StringTable.GetString(-352508196)
            Case StringTable.GetString(-352507157)
                Return StringTable.GetString(-352509657)
            Case StringTable.GetString(-352507170)
                Return StringTable.GetString(-352509687)
            Case StringTable.GetString(-352507187)
                Return StringTable.GetString(-352509616)
            Case StringTable.GetString(-352508640)
                Return StringTable.GetString(-352509509)
            Case StringTable.GetString(-352508654)
                Return StringTable.GetString(-352509566)
            Case StringTable.GetString(-352508671)
                Return StringTable.GetString(-352509468)
            Case StringTable.GetString(-352508556)
                Return StringTable.GetString(-352509489)
            Case Else
                Dim result As String = e
                If Regex.IsMatch(result, StringTable.GetString(-352509930)) Then
                    result = result.Replace(StringTable.GetString(-352507043), StringTable.GetString(-352509840))
                    result = result.Replace(StringTable.GetString(-352507356), StringTable.GetString(-352508056))
                    result = result.Replace(StringTable.GetString(-352509853), StringTable.GetString(-352509841))
                    result = result.Replace("]"c, ")"c)
                End If
                Return result
        End Select
    End Function

    ''' <summary>
    ''' Double quotes become %22, so a value cannot end the quoted argument it sits in: a"b gives
    ''' a%22b. Nothing stays Nothing.
    ''' </summary>
    Private Shared Function EscapeArgument(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("""", "%22")
    End Function

#Region "Mobile VBA"


    ''' <summary>
    ''' JSON fetch that does not force TLS 1.2.
    ''' </summary>
    Public Shared Function FetchJson(e As String) As Newtonsoft.Json.Linq.JToken
        Return DownloadJson(e, False)
    End Function
    ''' <summary>
    ''' Sends an x-requested-with header and passes forceTls12 on to cgs. An empty response gives
    ''' Nothing, while text that is not JSON makes JToken.Parse throw to the caller.
    ''' </summary>
    Public Shared Function DownloadJson(e As String, forceTls12 As Boolean) As Newtonsoft.Json.Linq.JToken
        Dim json As String = cgs(e, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, New Dictionary(Of String, String) From {{"x-requested-with", "c"}}, Nothing, False, 0, False, forceTls12, AddressHelper.ResolveAddress(StringTable.GetString(-352579862)), Nothing)
        If String.IsNullOrEmpty(json) Then Return Nothing
        Return Newtonsoft.Json.Linq.JToken.Parse(json)
    End Function
#End Region
End Class
End Namespace
