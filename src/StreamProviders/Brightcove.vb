Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Text.RegularExpressions

Namespace StreamProviders
    ''' <summary>
    ''' Turns a video page or player URL into a list of stream entries for the stream selector.
    ''' GetURL first gathers a video id, token, publisher id and player key from the URL or from the
    ''' fetched page. One host family is handled entirely through JSON endpoints and returns early.
    ''' The other routes converge on GetVideoData, which serialises an AMF request, posts it through
    ''' a web client bound to the page host's first resolved address, and returns the raw reply.
    ''' GetURL decodes that reply with AmfReader and maps each rendition to either a direct-download
    ''' command line or an HTTP Live Streaming entry, while FetchJsonValue separately reads one
    ''' value from a JSON endpoint, sending the player key as a header value.
    ''' </summary>
    Public NotInheritable Class Brightcove
        Inherits Global.Captvty.StreamProvider

        Public Overrides Function ToString() As String
            Return TextResources.aug(-352509314)
        End Function

        ''' <summary>
        ''' The provider claims a URL when the resource pattern matches anywhere in the string,
        ''' since Regex.IsMatch is unanchored unless the pattern itself anchors.
        ''' </summary>
        Public Overrides Function HandlesThisDomain(e As String) As Boolean
            Return Regex.IsMatch(e, TextResources.aug(-352509329))
        End Function

        Public Overrides Function GetURL(e As Uri) As System.Collections.Generic.List(Of StreamProviderSelector.FoundFileCommandLine)
            ' u starts as the full URL text; the first branch's regexes read it, and it is also
            ' the player URL sent in the AMF request.
            Dim u = e.ToString
            ' These stay at 0 or Nothing unless a branch below fills them, and GetVideoData treats
            ' a 0 publisher id and an empty token as absent.
            Dim FirstVideoId As Long = 0
            Dim FirstToken As String = Nothing
            Dim FirstPubId As Long = 0
            Dim FirstPlayerId As String = Nothing

            ' Only the first resolved address is kept and handed to GetVideoData as the address
            ' the AMF post goes through; a failed lookup or an empty list throws here, before any
            ' parsing.
            Dim b = Dns.GetHostEntry(e.Host).AddressList(0)

            ' URLs matching either the host suffix or the lowercase substring have their ids read
            ' from u by regex rather than from a fetched page body; for the host-suffix case
            ' Functions.cgs is called first with u among its arguments.
            If e.Host.EndsWith(TextResources.aug(-352510684)) OrElse e.ToString.ToLower.Contains(TextResources.aug(-352510697)) Then
                If e.Host.EndsWith(TextResources.aug(-352510684)) Then
                    Functions.cgs(e.ToString, Nothing, Nothing, Nothing, TextResources.aug(-352542442), u, False, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                End If

                ' A missing match yields an empty group value, and CLng of an empty string throws,
                ' so this route requires the id; the token and player key below just become empty
                ' strings.
                FirstVideoId = CLng(Regex.Match(u, TextResources.aug(-352510617), RegexOptions.IgnoreCase).Groups.Item(1).Value)
                FirstToken = Regex.Match(u, TextResources.aug(-352510636), RegexOptions.IgnoreCase).Groups.Item(1).Value
                FirstPlayerId = Regex.Match(u, TextResources.aug(-352510648), RegexOptions.IgnoreCase).Groups.Item(1).Value
            Else
                ' Bl picks the JSON route, which returns from inside its block on every path.
                Dim Bl = e.Host.EndsWith(TextResources.aug(-352510532))

                ' The page body is fetched once and reused by every regex in this branch; an empty
                ' or failed fetch ends the method with Nothing.
                Dim b3 = Functions.cgs(u, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If String.IsNullOrEmpty(b3) Then Return Nothing

                If Bl Then
                    ' The first capture group holds a JSON object embedded in the page, and
                    ' Singleline lets the pattern span line breaks.
                    Dim Match = Regex.Match(b3, TextResources.aug(-352510545), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    If Match.Success = False Then Return Nothing

                    Dim Json = JToken.Parse(Match.Groups.Item(1).Value)
                    Dim PubId = Json.SelectToken(TextResources.aug(-352510583))
                    Dim TLatest = Json.SelectToken(TextResources.aug(-352510492))
                    If PubId Is Nothing OrElse TLatest Is Nothing Then Return Nothing
                    ' The publisher id is read as a string and converted implicitly to Long, so a
                    ' non-numeric value throws rather than returning Nothing.
                    FirstPubId = PubId.Value(Of String)()
                    FirstPlayerId = TLatest.Value(Of String)()
                    ' Publisher id and player id fill a second URL whose body must match a pattern
                    ' that itself embeds the publisher id; its first group becomes service_url,
                    ' used later to build a request header.
                    b3 = String.Format(TextResources.aug(-352510526), FirstPubId, FirstPlayerId)

                    b3 = Functions.cgs(b3, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    If String.IsNullOrEmpty(b3) Then Return Nothing
                    Dim match1 = Regex.Match(b3, String.Format(TextResources.aug(-352510945), FirstPubId), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    If match1.Success = False Then Return Nothing
                    Dim service_url = match1.Groups.Item(1).Value
                    ' Substring(8) skips the first eight characters of the path, and a shorter
                    ' path throws. domain is True when the rest lacks the marker, and it chooses
                    ' both the replacement below and which manifest field supplies the video
                    ' token.
                    Dim domain = Not e.LocalPath.Substring(8).Contains(TextResources.aug(-352557445))

                    ' The manifest URL is derived from the original by swapping the host text,
                    ' then one path segment for one of two alternatives.
                    Dim b4 = u.Replace(TextResources.aug(-352510532), TextResources.aug(-352510882))
                    If domain Then
                        b4 = b4.Replace(TextResources.aug(-352510796), TextResources.aug(-352510809))
                    Else
                        b4 = b4.Replace(TextResources.aug(-352510796), TextResources.aug(-352510825))
                    End If
                    b3 = Functions.cgs(b4, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    If String.IsNullOrEmpty(b3) Then Return Nothing

                    Dim manifest = JToken.Parse(b3)
                    ' The base label comes from a field that must exist or Value throws; when
                    ' either of two optional fields exists, the first found is combined with it
                    ' through the same format string.
                    Dim default_content_type = manifest.SelectToken(TextResources.aug(-352510736)).Value(Of String)()
                    If Not manifest.SelectToken(TextResources.aug(-352510751)) Is Nothing Then
                        default_content_type = String.Format(TextResources.aug(-352532364), manifest.SelectToken(TextResources.aug(-352510751)).Value(Of String)(), default_content_type)
                    ElseIf Not manifest.SelectToken(TextResources.aug(-352510757)) Is Nothing Then
                        default_content_type = String.Format(TextResources.aug(-352532364), manifest.SelectToken(TextResources.aug(-352510757)).Value(Of String)(), default_content_type)
                    End If

                    ' The token is read as Long but stored as its string form, and that text is
                    ' what the next URL is formatted with.
                    Dim FirstVideoToken As String
                    If domain Then
                        Dim domain_token = manifest.SelectToken(TextResources.aug(-352510156))
                        If domain_token Is Nothing Then Return Nothing
                        FirstVideoToken = domain_token.Value(Of Long)()
                    Else
                        ' Outside the domain case a second field is preferred, falling back to the
                        ' one the domain case uses; if both are missing the method returns
                        ' Nothing.
                        Dim domain_token = manifest.SelectToken(TextResources.aug(-352510164))
                        If domain_token Is Nothing Then
                            domain_token = manifest.SelectToken(TextResources.aug(-352510156))
                            If domain_token Is Nothing Then Return Nothing
                        End If
                        FirstVideoToken = domain_token.Value(Of Long)()
                    End If

                    b4 = String.Format(TextResources.aug(-352510094), FirstPubId, FirstVideoToken)
                    ' This request adds one header whose value is formatted from service_url, and
                    ' routes through the address AddressHelper resolves for the resource name.
                    b3 = Functions.cgs(b4, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, New Dictionary(Of String, String)() From {{TextResources.aug(-352576530), String.Format(TextResources.aug(-352510024), service_url)}}, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(TextResources.aug(-352579885)), Nothing)
                    If String.IsNullOrEmpty(b3) Then Return Nothing

                    manifest = JToken.Parse(b3)
                    ' Each selected token is one rendition, visited from the highest value of the
                    ' field later read as bitrate, so the list starts with the highest-rate
                    ' entries.
                    Dim videos = manifest.SelectTokens(TextResources.aug(-352510053))
                    If videos Is Nothing Then Return Nothing
                    Dim suc = New List(Of StreamProviderSelector.FoundFileCommandLine)
                    For Each v2 In videos.OrderByDescending(Function(x) x.SelectToken(TextResources.aug(-352509432)))
                        Dim link As String = v2.Value(Of String)(TextResources.aug(-352529592))

                        Dim bitrate As Integer
                        Dim width As String
                        Dim Height As String
                        Dim sfcl As StreamProviderSelector.FoundFileCommandLine

                        ' Renditions whose type field equals the resource value become direct
                        ' downloads run by the program at StoreFolderPath3 with the link and proxy
                        ' description as arguments; the rest are treated as playlists.
                        If v2.Value(Of String)(TextResources.aug(-352509965)) = TextResources.aug(-352507569) Then
                            bitrate = v2.Value(Of Integer)(TextResources.aug(-352509432))
                            width = v2.Value(Of String)(TextResources.aug(-352505683))
                            Height = v2.Value(Of String)(TextResources.aug(-352505703))
                            Dim length As Integer = v2.Value(Of Integer)(TextResources.aug(-352551637))
                            ' The label uses integer division: a bitrate of 2500000 gives 2500000
                            ' \ 1024 = 2441.
                            sfcl = New StreamProviderSelector.FoundFileCommandLine(link, String.Format(TextResources.aug(-352509981), default_content_type, width, Height, bitrate \ 1024), TextResources.aug(-352573601), New ProcessStartInfo(AppConfig.StoreFolderPath3, TextResources.aug(-352566937) & link & TextResources.aug(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                            ' Functions.cgs writes the formatted duration into a 20-character
                            ' buffer, whose text becomes the info line.
                            Dim length_formated = New Text.StringBuilder(20)
                            Functions.cgs(length, length_formated, length_formated.Capacity)
                            sfcl.SetInfo(String.Format(TextResources.aug(-352509990), length_formated.ToString()))
                        Else
                            ' Links with this prefix are skipped, as are playlists whose variant
                            ' list comes back Nothing; neither adds an entry.
                            If link.StartsWith(TextResources.aug(-352510431)) Then Continue For
                            Dim variants = New Downloaders.AppleHTTPLiveStreaming(link, AddressHelper.ResolveAddress(TextResources.aug(-352579885))).GetVariantStreams()
                            If variants Is Nothing Then Continue For
                            ' The variant with the largest Item1 supplies the bitrate and
                            ' resolution shown; First throws on an empty, non-Nothing list.
                            Dim first = (From a In variants Order By a.Item1 Descending).First
                            bitrate = first.Item1
                            width = first.Item2.Width
                            Height = first.Item2.Height
                            sfcl = New StreamProviderSelector.FoundFileCommandLine(link, default_content_type, TextResources.aug(-352578159), DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Nothing, AddressHelper.ResolveAddress(TextResources.aug(-352579885)), False, Nothing, Nothing)
                            sfcl.SetInfo(TextResources.aug(-352510419))
                        End If
                        ' Here Math.Round works on a floating result, so 2500000 / 1024 =
                        ' 2441.40625 shows as 2441; every entry is preselected.
                        sfcl.SetQuality(String.Format(TextResources.aug(-352510460), width, Height, Math.Round(bitrate / 1024)))
                        sfcl.SetSelected(True)
                        suc.Add(sfcl)
                    Next
                    Return suc
                End If

                ' On the page route the id, token and player key come from one of these pattern
                ' sets; a failed CLng of the id is swallowed and leaves it at 0, so the request
                ' can still go out with a token.
                If Regex.IsMatch(b3, TextResources.aug(-352510381), RegexOptions.IgnoreCase) Then
                    Try
                        FirstVideoId = CLng(Regex.Match(b3, TextResources.aug(-352510302), RegexOptions.IgnoreCase).Groups.Item(1).Value)
                    Catch
                    End Try
                    FirstToken = Regex.Match(b3, TextResources.aug(-352510224), RegexOptions.IgnoreCase).Groups.Item(1).Value
                    FirstPlayerId = Regex.Match(b3, TextResources.aug(-352510267), RegexOptions.IgnoreCase).Groups.Item(1).Value
                ElseIf Bl Then
                    FirstVideoId = CLng(TextResources.aug(-352511715))
                    FirstPlayerId = Regex.Match(b3, TextResources.aug(-352511631), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups.Item(1).Value
                Else
                    Try
                        FirstVideoId = CLng(Regex.Match(b3, TextResources.aug(-352511639), RegexOptions.IgnoreCase).Groups.Item(1).Value)
                    Catch
                    End Try
                    FirstToken = Regex.Match(b3, TextResources.aug(-352511678), RegexOptions.IgnoreCase).Groups.Item(1).Value
                    FirstPlayerId = Regex.Match(b3, TextResources.aug(-352511560), RegexOptions.IgnoreCase).Groups.Item(1).Value
                End If
                ' When the marker is present, a third pattern set overrides the values above, and
                ' here a missing id or publisher id throws because no Try surrounds these CLng
                ' calls.
                If b3.Contains(TextResources.aug(-352511595)) Then
                    FirstVideoId = CLng(Regex.Match(b3, TextResources.aug(-352511504), RegexOptions.IgnoreCase).Groups.Item(1).Value)
                    FirstPubId = CLng(Regex.Match(b3, TextResources.aug(-352511505), RegexOptions.IgnoreCase).Groups.Item(1).Value)
                    FirstPlayerId = Regex.Match(b3, TextResources.aug(-352511543), RegexOptions.IgnoreCase).Groups.Item(1).Value
                End If
            End If

            ' The last argument 0 is the first request mode; the same request is repeated with 2
            ' below when a stream check fails.
            Dim data = GetVideoData(u, FirstVideoId, FirstToken, FirstPubId, FirstPlayerId, b, 0)
            If data Is Nothing Then Return Nothing
            Using objectProxy As New AmfReader(New IO.MemoryStream(data))
                ' Only the first body of the AMF reply is used.
                Dim amfmsg As AmfBody = objectProxy.ReadMessage().GetBody(0)
                Try
                    ' Indexing a missing level throws, so the Try turns any reply without the
                    ' nested object into Nothing.
                    If amfmsg.GetContent()(TextResources.aug(-352511961))(TextResources.aug(-352511969))(TextResources.aug(-352511987)) Is Nothing Then Return Nothing
                Catch
                    Return Nothing
                End Try
                Dim collection As New System.Collections.Generic.List(Of StreamProviderSelector.FoundFileCommandLine)

                Dim programmedContentTitle = Functions.cgy(CStr(amfmsg.GetContent()(TextResources.aug(-352511961))(TextResources.aug(-352511969))(TextResources.aug(-352511987))(TextResources.aug(-352511876))))
                Try
                    ' An empty renditions array means a single URL field describes the video,
                    ' giving one direct-download entry. If the field is not an Array, TryCast
                    ' yields Nothing, .Length throws, and the outer Catch returns the still empty
                    ' list.
                    If TryCast(amfmsg.GetContent()(TextResources.aug(-352511961))(TextResources.aug(-352511969))(TextResources.aug(-352511987))(TextResources.aug(-352511918)), Array).Length = 0 Then
                        Dim videoURL = CStr(amfmsg.GetContent()(TextResources.aug(-352511961))(TextResources.aug(-352511969))(TextResources.aug(-352511987))(TextResources.aug(-352511933)))

                        Dim sfc As New StreamProviderSelector.FoundFileCommandLine(videoURL, programmedContentTitle, TextResources.aug(-352573601), New ProcessStartInfo(AppConfig.StoreFolderPath3, TextResources.aug(-352566937) & videoURL & TextResources.aug(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                        collection.Add(sfc)
                        Return collection
                    End If
                    Dim streams = CType(amfmsg.GetContent()(TextResources.aug(-352511961))(TextResources.aug(-352511969))(TextResources.aug(-352511987))(TextResources.aug(-352511918)), Array)
                    ' ArrayItemComparer fixes the visiting order, which matters because the stream
                    ' check below runs only for the first qualifying stream.
                    Array.Sort(streams, New ArrayItemComparer)
                    Dim AddCookies As String = Nothing
                    Dim third As Boolean
                    For Each Stream In streams
                        Dim filename As String = Stream(TextResources.aug(-352511814)).ToString
                        Dim filename_without_extension As String = IO.Path.GetFileNameWithoutExtension(filename)
                        ' With a title, the display name is built from title, width, height and
                        ' rate over 1024 rounded; without one, the file name without extension is
                        ' kept.
                        If Not String.IsNullOrEmpty(programmedContentTitle) Then _
                            filename_without_extension = String.Format(TextResources.aug(-352509981), programmedContentTitle, Stream(TextResources.aug(-352511829)), Stream(TextResources.aug(-352511848)), Math.Round(Stream(TextResources.aug(-352511750)) / 1024))

                        Dim sfcl As StreamProviderSelector.FoundFileCommandLine = Nothing
                        ' Files with this prefix are rewritten by a string swap and go to the
                        ' StoreFolderPath3 program, unless the first one fails the check.
                        If filename.StartsWith(TextResources.aug(-352543288)) Then
                            filename = filename.Replace(TextResources.aug(-352511767), TextResources.aug(-352511801))
                            If third = False Then
                                ' The check runs while third is False, that is until a prefixed
                                ' file passes it; a result other than 200 triggers a second AMF
                                ' request with mode 2, whose URL field becomes one playlist entry,
                                ' and the loop stops so later streams are not listed.
                                If 200.0 <> Functions.cgs(filename, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 0, False, False, Nothing, Nothing) Then
                                    Dim b5 = GetVideoData(u, FirstVideoId, FirstToken, FirstPubId, FirstPlayerId, b, 2)
                                    If b5 Is Nothing Then Return Nothing
                                    Using amfmsg_afd5 As New AmfReader(New IO.MemoryStream(b5))
                                        filename = CStr(amfmsg_afd5.ReadMessage().GetBody(0).GetContent()(TextResources.aug(-352511961))(TextResources.aug(-352511969))(TextResources.aug(-352511987))(TextResources.aug(-352511933)))
                                        sfcl = New StreamProviderSelector.FoundFileCommandLine(filename, filename_without_extension, TextResources.aug(-352578159), DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Nothing, AddressHelper.ResolveAddress(TextResources.aug(-352579885)), False, Nothing, Nothing)
                                    End Using
                                    collection.Add(sfcl)
                                    Exit For
                                End If
                            End If
                            ' Setting third makes later prefixed files skip the check.
                            sfcl = New StreamProviderSelector.FoundFileCommandLine(filename, filename_without_extension, TextResources.aug(-352573601), New ProcessStartInfo(AppConfig.StoreFolderPath3, TextResources.aug(-352566937) & filename & TextResources.aug(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                            third = True
                        Else
                            ' Other files use the program at StoreFolderPath2, with arguments
                            ' produced by a regex rewrite of the file name.
                            sfcl = New StreamProviderSelector.FoundFileCommandLine(filename, filename_without_extension, TextResources.aug(-352573615), New ProcessStartInfo(AppConfig.StoreFolderPath2, Regex.Replace(filename, TextResources.aug(-352539660), TextResources.aug(-352539709))), Nothing, Nothing, Nothing)
                            ' When the reply's boolean flag is set, the cookie arguments from
                            ' Functions.cgx are fetched once, cached in AddCookies, and appended
                            ' to each such entry.
                            If CBool(amfmsg.GetContent()(TextResources.aug(-352511961))(TextResources.aug(-352511969))(TextResources.aug(-352511987))(TextResources.aug(-352511186))) Then
                                If AddCookies Is Nothing Then AddCookies = Functions.cgx(TextResources.aug(-352543689))
                                sfcl.GetStartInfo().Arguments &= AddCookies
                            End If
                        End If

                        Dim length_formated = New Text.StringBuilder(20)
                        Functions.cgs(CLng(Stream(TextResources.aug(-352551637))), length_formated, length_formated.Capacity)
                        ' Quality text joins width, height and the rate over 1024 rounded between
                        ' resource separators, e.g. 800000 gives 781.25, shown as 781.
                        sfcl.SetQuality(TextResources.aug(-352511224) & Stream(TextResources.aug(-352511829)) & TextResources.aug(-352565712) & Stream(TextResources.aug(-352511848)) & TextResources.aug(-352511110) & Math.Round(Stream(TextResources.aug(-352511750)) / 1024) & TextResources.aug(-352511128))
                        sfcl.SetInfo(TextResources.aug(-352511141) & length_formated.ToString)
                        sfcl.SetSelected(True)
                        collection.Add(sfcl)
                    Next
                Catch
                End Try
                ' Any exception while mapping streams is swallowed, so entries added before the
                ' failure are returned; a failure on the first stream gives an empty list.
                Return collection
            End Using
        End Function

        Private Function GetVideoData(videoplayer As String, videoId As Long, token As String, publisherID As Long, playerKey As String, CacheServer As System.Net.IPAddress, secondarg As Integer) As Byte()
            ' The player descriptor is a typed AMF object holding at most one key, added only when
            ' playerKey is non-empty.
            Dim arraylist As New Global.Captvty.FluorineFx.ASObject(TextResources.aug(-352511050))

            ' A key with the resource prefix is sent as text minus its first four characters; any
            ' other non-empty key must parse as Int64, and a non-numeric one throws to the caller.
            If playerKey.StartsWith(TextResources.aug(-352511098)) Then
                arraylist.Add(TextResources.aug(-352511091), playerKey.Substring(4))
            ElseIf Not String.IsNullOrEmpty(playerKey) Then
                arraylist.Add(TextResources.aug(-352511008), Convert.ToInt64(playerKey))
            End If

            ' The request object carries the player URL, the video id, the request mode and a
            ' one-item list wrapping the descriptor.
            Dim body As New Global.Captvty.FluorineFx.ASObject(TextResources.aug(-352511024))
            body.Add(TextResources.aug(-352511448), videoplayer)
            body.Add(TextResources.aug(-352511466), videoId)
            body.Add(TextResources.aug(-352511483), secondarg)
            body.Add(TextResources.aug(-352511368), New ArrayList(New Global.Captvty.FluorineFx.ASObject() {arraylist}))
            Dim mybody = body
            ' A token takes precedence over the publisher id, and a zero publisher id counts as
            ' absent, so with neither only the fields above are sent.
            If Not String.IsNullOrEmpty(token) Then
                mybody.Add(TextResources.aug(-352511405), token)
            ElseIf publisherID <> 0 Then
                mybody.Add(TextResources.aug(-352511421), publisherID)
            End If
            ' The envelope uses version 3 and one body whose argument array holds Nothing followed
            ' by the request object.
            Dim adpu As New AmfMessage(CType(3, UInt16))
            Dim message2 As New AmfBody(TextResources.aug(-352511311), String.Empty, New ArrayList(New Global.Captvty.FluorineFx.ASObject() {Nothing, mybody}))
            adpu.AddBody(message2)
            Dim bytes As Byte() = Nothing
            ' The writer is disposed before ToArray so all written data is in the stream;
            ' MemoryStream.ToArray still works after the stream is closed.
            Using memoryStream As New IO.MemoryStream()
                Using instance8 As New AmfWriter(memoryStream)
                    instance8.WriteMessage(adpu)
                End Using
                bytes = memoryStream.ToArray()
            End Using
            Dim respkek As Byte() = Nothing
            Try
                ' The post goes through a CookieWebClient built with the address resolved in
                ' GetURL; any error is swallowed, leaving respkek Nothing, which callers turn into
                ' no result.
                Using wc As New CookieWebClient(CacheServer)
                    wc.Headers.Add(Net.HttpRequestHeader.ContentType, TextResources.aug(-352511262))
                    respkek = wc.UploadData(TextResources.aug(-352511270), bytes)
                End Using
            Catch
            End Try
            Return respkek
        End Function

        ''' <summary>
        ''' Fetches JSON from a URL joining the resource prefix, videoplayer, the separator string
        ''' also used in GetURL, and publisherID, sending playerKey as the value of its one header.
        ''' </summary>
        Public Shared Function FetchJsonValue(videoplayer As String, publisherID As String, playerKey As String, ServiceURL As String) As String
            Dim bch = New Dictionary(Of String, String)() From {{TextResources.aug(-352512749), playerKey}}
            Dim str As String
            ' ServiceURL only selects the address the request is routed through; without it,
            ' Nothing is passed for that argument.
            If ServiceURL IsNot Nothing Then
                str = Functions.cgs(TextResources.aug(-352512767) & videoplayer & TextResources.aug(-352510796) & publisherID, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, bch, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(ServiceURL), Nothing)
            Else
                str = Functions.cgs(TextResources.aug(-352512767) & videoplayer & TextResources.aug(-352510796) & publisherID, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, bch, Nothing, False, 0, False, False, Nothing, Nothing)
            End If
            If String.IsNullOrEmpty(str) Then
                Return Nothing
            End If
            ' An empty reply or a missing token yields Nothing; otherwise the token's string value
            ' is returned.
            Dim resultToken = JToken.Parse(str).SelectToken(TextResources.aug(-352512675))
            If resultToken Is Nothing Then Return Nothing
            Return resultToken.Value(Of String)()
        End Function
    End Class
End Namespace
