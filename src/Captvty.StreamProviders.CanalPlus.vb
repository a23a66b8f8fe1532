' Five stream providers. Each one claims a host in HandlesThisDomain, by suffix or by regex, and
' in GetURL turns a page URI into FoundFileCommandLine entries. Every GetURL first fetches the
' page through Captvty.Functions.cgs and returns Nothing when that yields no text. Four of them
' then make one or two more requests, following a URL or ids found by regex, XPath or JSON.
' Entries either name a DownloaderKind for the built-in HDS or HLS downloader, or carry a
' ProcessStartInfo for an external program.
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public NotInheritable Class AdobeHdsStreamProvider
    Inherits Captvty.StreamProvider

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return StringTable.aug(-352460653)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        ' String.EndsWith here is case-sensitive and culture-sensitive, so the host must end with
        ' the stored suffix in the same case.
        Return domain.EndsWith(StringTable.aug(-352460668))
    End Function

    Public Overrides Function GetURL(pageUri As System.Uri) As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim requestUrl As String = pageUri.ToString()

        Dim cookies As CookieContainer = Nothing

        Dim responseInfo As String = Nothing

        Dim html As String = Captvty.Functions.cgs(requestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim found As New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)()
        ' Groups(0) is the whole regex match. With no match its Value is an empty string, which is
        ' still passed to cbg.
        Dim manifests As List(Of String) = Captvty.Downloaders.AdobeHTTPDynamicStreaming.cbg(Regex.Match(html, StringTable.aug(-352460551)).Groups(0).Value)

        For Each manifest As String In manifests
            ' The query is cut at '?', a fixed substring is deleted, the last '/' segment is kept,
            ' and a second fixed substring is deleted. Ignoring the deletions, "a/b/clip.x?t=1"
            ' gives "clip.x". Replace with Nothing removes every occurrence.
            Dim name As String = manifest.Split(New Char() {"?"c})(0).Replace(StringTable.aug(-352460607), Nothing).Split(New Char() {"/"c}).Last().Replace(StringTable.aug(-352566322), Nothing)
            ' A fixed suffix is appended to every manifest URL before it is handed to the HDS
            ' downloader kind.
            Dim item As New Captvty.StreamProviderSelector.FoundFileCommandLine(manifest & StringTable.aug(-352512311), name, StringTable.aug(-352573615), Captvty.DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming, Nothing, AddressHelper.ResolveAddress(StringTable.aug(-352579862)), True, Nothing, Nothing)
            found.Add(item)
        Next

        Return found
    End Function
End Class

Public NotInheritable Class HtmlScriptStreamProvider
    Inherits Captvty.StreamProvider

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return StringTable.aug(-352505447)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        Return domain.EndsWith(StringTable.aug(-352505463))
    End Function

    Public Overrides Function GetURL(pageUri As System.Uri) As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim requestUrl As String = pageUri.ToString()

        Dim cookies As CookieContainer = Nothing

        Dim responseInfo As String = Nothing

        Dim html As String = Captvty.Functions.cgs(requestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim document As New HtmlAgilityPack.HtmlDocument()
        document.LoadHtml(html)

        ' A missing node returns Nothing; a node without its attribute makes GetURL throw.
        Dim videoUrl As String = document.DocumentNode.SelectSingleNode(StringTable.aug(-352505345))?.Attributes(StringTable.aug(-352528313)).Value
        If videoUrl Is Nothing Then Return Nothing
        ' The attribute is HTML-decoded before the fixed prefix is added, so entities such as
        ' &amp; become literal characters.
        videoUrl = StringTable.aug(-352505406) & WebUtility.HtmlDecode(videoUrl)
        Dim tokenData As String = document.DocumentNode.SelectSingleNode(StringTable.aug(-352505801))?.Attributes(StringTable.aug(-352505827)).Value
        If tokenData Is Nothing Then Return Nothing

        ' The scraped token data fills placeholder {0} of the format string, which gives the URL
        ' of the second request.
        Dim tokenUrl As String = String.Format(StringTable.aug(-352505844), tokenData)

        ' cookies and requestUrl are cleared so nothing from the first call carries into the
        ' second. From here on, requestUrl only serves as the second call's responseInfo argument.
        cookies = Nothing
        requestUrl = Nothing

        html = Captvty.Functions.cgs(tokenUrl, cookies, Nothing, Nothing, Nothing, requestUrl, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim json As JObject = JObject.Parse(html)
        ' The stream URL is the value of whichever property comes first in that JSON object,
        ' whatever its name. A non-object value makes this line throw.
        Dim streamUrl As String = CType(json(StringTable.aug(-352542685)).First, JProperty).Value.ToString()
        Dim fileToken As String = json(StringTable.aug(-352505683)).ToString()
        Dim domain As String = json(StringTable.aug(-352505703)).ToString()

        ' The file token and domain are appended to videoUrl. The combined string becomes the
        ' entry's second argument, where the other providers pass a title.
        videoUrl = videoUrl & StringTable.aug(-352583569) & fileToken & StringTable.aug(-352568788) & domain

        Return New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)(New Captvty.StreamProviderSelector.FoundFileCommandLine() {New Captvty.StreamProviderSelector.FoundFileCommandLine(streamUrl, videoUrl, StringTable.aug(-352573601), New ProcessStartInfo(AppConfig.DownloaderPath, StringTable.aug(-352566937) & streamUrl.Replace("""", "%22") & StringTable.aug(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)})
    End Function

    ''' <summary>
    ''' Decodes text written in a private digit alphabet. Character 0 of the alphabet string is the
    ''' separator, and characters 1 to 10 stand for the digits 1 to 9 and 0. Digits collect until a
    ''' separator, and then the number becomes one UTF-16 character: alphabet positions 6 and 5
    ''' followed by the separator give "65", which becomes "A".
    ''' </summary>
    Public Function DecodeCustomAlphabet(encoded As String) As String
        Dim separator As String = StringTable.aug(-352505049).Substring(0, 1)

        Dim length As Integer = encoded.Length

        Dim decoded As String = Nothing
        Dim digits As String = Nothing

        For index As Integer = 0 To length - 1
            Dim ch As String = encoded.Substring(index, 1)
            ' A separator before any digit calls Integer.Parse(Nothing), which throws
            ' ArgumentNullException. Digits after the last separator are dropped.
            If ch = separator Then
                decoded &= CStr(ChrW(Integer.Parse(digits)))

                digits = String.Empty
            Else
                ' Characters not found at alphabet positions 1 to 10 are skipped without error.
                For digit As Integer = 1 To 10
                    If StringTable.aug(-352505049).Substring(digit, 1) = ch Then
                        ' Position 10 stands for the digit 0, so ten symbols cover 0 to 9.
                        If digit = 10 Then
                            digit = 0
                        End If

                        digits &= CStr(digit)
                        Exit For
                    End If
                Next
            End If
        Next

        ' An empty input returns Nothing rather than an empty string.
        Return decoded
    End Function
End Class

Public NotInheritable Class XmlManifestStreamProvider
    Inherits Captvty.StreamProvider

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return StringTable.aug(-352459969)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        Return domain.EndsWith(StringTable.aug(-352460011))
    End Function

    Public Overrides Function GetURL(pageUri As System.Uri) As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim found As New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)()

        Dim requestUrl As String = pageUri.ToString()

        Dim cookies As CookieContainer = Nothing

        Dim responseInfo As String = Nothing

        ' Unlike the other page fetches, this call passes a fixed string as cgs's last argument.
        Dim html As String = Captvty.Functions.cgs(requestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, StringTable.aug(-352459909))
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim manifestUrl As String = Regex.Match(html, StringTable.aug(-352459780), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(0).Value
        ' A relative match is resolved against the page URI; an absolute URL in the match is kept
        ' as it is.
        manifestUrl = New System.Uri(pageUri, manifestUrl).ToString()
        cookies = Nothing
        responseInfo = Nothing
        html = Captvty.Functions.cgs(manifestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim manifest As New XmlDocument()
        ' Clearing XmlResolver stops LoadXml from fetching external DTDs or entities that the
        ' manifest references.
        manifest.XmlResolver = Nothing
        manifest.LoadXml(html)
        Dim title As String = manifest.SelectSingleNode(StringTable.aug(-352459811)).InnerText
        Dim streamUrl As String = manifest.SelectSingleNode(StringTable.aug(-352459825)).Attributes(StringTable.aug(-352530430)).Value
        Dim altStreamUrl As String = Nothing
        Try
            ' If the attribute is missing, Attributes(...) returns Nothing and .Value throws. The
            ' empty Catch leaves altStreamUrl as Nothing, so no second entry is added.
            altStreamUrl = manifest.SelectSingleNode(StringTable.aug(-352459825)).Attributes(StringTable.aug(-352460251)).Value
        Catch ex As System.Exception
        End Try

        Dim item As New Captvty.StreamProviderSelector.FoundFileCommandLine(streamUrl, title, StringTable.aug(-352578159), Captvty.DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Nothing, Nothing, True, Nothing, Nothing)
        found.Add(item)

        ' The alternative stream becomes a second entry, with a title suffix, only when it is
        ' present and differs from the first URL.
        If Not String.IsNullOrEmpty(altStreamUrl) AndAlso altStreamUrl <> streamUrl Then

            Dim altItem As New Captvty.StreamProviderSelector.FoundFileCommandLine(altStreamUrl, title & StringTable.aug(-352460266), StringTable.aug(-352578159), Captvty.DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Nothing, Nothing, True, Nothing, Nothing)
            found.Add(altItem)
        End If

        Return found
    End Function
End Class

Public NotInheritable Class HlsPlaylistStreamProvider
    Inherits Captvty.StreamProvider

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return StringTable.aug(-352513375)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        Return domain.EndsWith(StringTable.aug(-352513389))
    End Function

    Public Overrides Function GetURL(pageUri As System.Uri) As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim requestUrl As String = pageUri.ToString()

        Dim cookies As CookieContainer = Nothing

        Dim responseInfo As String = Nothing

        Dim html As String = Captvty.Functions.cgs(requestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        ' Groups(1) is the first capture group. With no match it is an empty string, which is then
        ' passed to cgs as the URL.
        Dim configUrl As String = Regex.Match(html, StringTable.aug(-352513408), RegexOptions.IgnoreCase).Groups(1).Value
        cookies = Nothing
        responseInfo = Nothing
        html = Captvty.Functions.cgs(configUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim title As String = Regex.Match(html, StringTable.aug(-352513302)).Groups(1).Value
        Dim baseUrl As String = Regex.Match(html, StringTable.aug(-352513335)).Groups(1).Value

        Dim chunks As MatchCollection = Regex.Matches(html, StringTable.aug(-352514797))
        ' With no chunk matches the method returns Nothing, not an empty list.
        If chunks.Count = 0 Then
            Return Nothing
        End If

        Dim found As New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)()

        For Each chunkMatch As Match In chunks
            Dim chunk As String = chunkMatch.Groups(1).Value

            ' Each chunk gives one entry. The URL is baseUrl plus the chunk path, and the title
            ' adds Path.GetFileName(chunk), so "v/seg_720.mp4" gives "seg_720.mp4". Quotes in the
            ' base and chunk are escaped to %22 before they go into the media player's arguments.
            found.Add(New Captvty.StreamProviderSelector.FoundFileCommandLine(baseUrl & chunk, title & StringTable.aug(-352564800) & System.IO.Path.GetFileName(chunk) & StringTable.aug(-352551496), StringTable.aug(-352573615), New ProcessStartInfo(AppConfig.MediaPlayerPath, StringTable.aug(-352540127) & baseUrl.Replace("""", "%22") & StringTable.aug(-352540130) & chunk.Replace("""", "%22") & StringTable.aug(-352566937)), Nothing, Nothing, Nothing))
        Next
        Return found
    End Function
End Class

Public NotInheritable Class JsonCdnStreamProvider
    Inherits Captvty.StreamProvider

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return StringTable.aug(-352514260)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        ' Unlike the suffix checks elsewhere, the host is tested with a regex, so a pattern
        ' without anchors may match anywhere in the name.
        Return Regex.IsMatch(domain, StringTable.aug(-352514279))
    End Function

    Public Overrides Function GetURL(pageUri As System.Uri) As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim requestUrl As String = pageUri.ToString()

        Dim cookies As CookieContainer = Nothing

        Dim responseInfo As String = Nothing

        Dim html As String = Captvty.Functions.cgs(requestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        ' Pages without the fixed marker text are rejected before any ids are extracted.
        If String.IsNullOrEmpty(html) OrElse Not html.Contains(StringTable.aug(-352514295)) Then
            Return Nothing
        End If

        ' The capture is split on '_' into video, course and quality ids, so "12_ab_34" gives 12,
        ' ab and 34. Fewer than three parts make the indexing below throw
        ' IndexOutOfRangeException.
        Dim ids As String() = Regex.Match(html, StringTable.aug(-352514185), RegexOptions.IgnoreCase).Groups(1).Value.Split(New Char() {"_"c})

        Dim videoId As String = ids(0)
        Dim courseId As String = ids(1)
        Dim qualityId As String = ids(2)

        Dim found As New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)()

        ' responseInfo is reused to hold the info URL, and requestUrl becomes the responseInfo
        ' argument of the next call.
        responseInfo = String.Format(StringTable.aug(-352514195), videoId, courseId, qualityId)
        cookies = Nothing
        requestUrl = Nothing
        html = Captvty.Functions.cgs(responseInfo, cookies, Nothing, Nothing, Nothing, requestUrl, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim json As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
        Dim title As String = CStr(json(StringTable.aug(-352497163))(StringTable.aug(-352572656)))

        Dim streamUrl As String = CStr(json(StringTable.aug(-352504988)))
        ' videoId and qualityId must be numeric text for CInt, or this line throws; the course id
        ' is passed as text.
        Dim token As String = ResolveSegmentUrl(StringTable.aug(-352535666), CInt(videoId), courseId, CInt(qualityId))
        If token Is Nothing Then
            Return Nothing
        End If

        streamUrl &= token

        Dim item As New Captvty.StreamProviderSelector.FoundFileCommandLine(streamUrl, title, StringTable.aug(-352578159), Captvty.DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Nothing, Nothing, False, Nothing, Nothing)
        ' This provider returns a single entry and marks it selected.
        item.SetSelected(True)
        found.Add(item)
        Return found
    End Function

    ''' <summary>
    ''' Fetches a JSON reply for the given ids and returns one string field from it. It returns
    ''' Nothing when the reply is empty or its status field is not 200.
    ''' </summary>
    Public Shared Function ResolveSegmentUrl(baseUrl As String, videoId As Integer, courseId As String, qualityId As Integer) As String
        Dim requestUrl As String = String.Format(StringTable.aug(-352514120), baseUrl, videoId, courseId, qualityId)

        Dim cookies As CookieContainer = Nothing

        Dim responseInfo As String = Nothing
        Dim response As String = Captvty.Functions.cgs(requestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(response) Then
            Return Nothing
        End If

        Dim json As JObject = JObject.Parse(response)
        ' The status field is read as text and then converted, so both "200" and 200 pass; a
        ' missing field throws.
        If System.Convert.ToInt32(json(StringTable.aug(-352532085)).ToString()) <> 200 Then
            Return Nothing
        End If

        Return CStr(json(StringTable.aug(-352527844)))
    End Function

    Public Shared Function FetchDefaultToken() As String
        ' Uses the same info URL format as GetURL, filled with fixed ids instead of ids scraped
        ' from a page.
        Dim requestUrl As String = String.Format(StringTable.aug(-352514195), 15863, StringTable.aug(-352535637), 22707)
        Dim cookies As CookieContainer = Nothing
        Dim responseInfo As String = Nothing

        Dim response As String = Captvty.Functions.cgs(requestUrl, cookies, Nothing, Nothing, Nothing, responseInfo, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(response) Then
            Return Nothing
        End If

        ' If ResolveSegmentUrl returns Nothing, the & operator treats it as an empty string. The
        ' result is then the bare stream URL followed by the fixed suffix added next.
        response = JObject.Parse(response).Value(Of String)(StringTable.aug(-352504988)) & ResolveSegmentUrl(StringTable.aug(-352535666), 15863, StringTable.aug(-352535637), 22707)

        response &= StringTable.aug(-352514063)
        Return response
    End Function
End Class
