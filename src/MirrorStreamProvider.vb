' Resolves pages from several mirror hosts into download entries: either direct MP4 files run
' through an external command line, or HTTP Live Streaming playlists. GetURL inspects the page
' text and chooses between two paths. BuildCommandsFromJson queries an API by episode ID and
' builds one entry per quality key present in the reply. GetPlaylist reads a JSON block embedded
' in a page and lists its links. Both paths use the options dictionary for quality labels, and
' GetPlaylist also uses it for result order; ResolveVideoUrl is a separate shared helper.
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Captvty.DownloadListViewItem

Public NotInheritable Class MirrorStreamProvider
    Inherits Captvty.StreamProvider

    ''' <summary>
    ''' Key order matters: GetPlaylist sorts its results by a key's position here. Each value is
    ''' what SetQuality receives for that key. The first two keys share one value.
    ''' </summary>
    Private options As New Dictionary(Of String, String) From {
        {StringTable.aug(-352514080), StringTable.aug(-352514094)},
        {StringTable.aug(-352514099), StringTable.aug(-352514094)},
        {StringTable.aug(-352514514), StringTable.aug(-352514553)},
        {StringTable.aug(-352514463), StringTable.aug(-352512355)},
        {StringTable.aug(-352514466), StringTable.aug(-352514384)},
        {StringTable.aug(-352514386), StringTable.aug(-352514425)}
    }

    Public Overrides Function ToString() As String
        Return "Moeishen"
    End Function

    Public Overrides Function HandlesThisDomain(ByVal host As String) As Boolean
        ' Or, not OrElse, is used, so every suffix is tested; any host ending with one of them is
        ' accepted.
        Return host.EndsWith(StringTable.aug(-352514323)) Or host.EndsWith(StringTable.aug(-352514361)) Or
               host.EndsWith(StringTable.aug(-352515787)) Or host.EndsWith(StringTable.aug(-352515802)) Or
               host.EndsWith(StringTable.aug(-352515821)) Or host.EndsWith(StringTable.aug(-352515836)) Or
               host.EndsWith(StringTable.aug(-352515718)) Or host.EndsWith(StringTable.aug(-352515729)) Or
               host.EndsWith(StringTable.aug(-352515748))
    End Function

    Public Overrides Function GetURL(ByVal pageURL As Uri) As Collections.Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim html As String = pageURL.ToString
        Dim Contents As String = Captvty.Functions.cgs(html, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(Contents) Then Return Nothing

        Dim FoundLinks As New Collections.Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)

        ' The null assignments must be tested before the generic populate check further down,
        ' because that check also matches "= null;".
        If Contents.Contains("options.populateNote = null;") Or Contents.Contains("options.populateContent = null;") Then
            ' An empty group value still goes to BuildCommandsFromJson, which then builds its
            ' request with an empty ID.
            Dim episodeID As String = Regex.Match(Contents, "episode_id: '([^']+)',").Groups(1).Value

            FoundLinks = BuildCommandsFromJson(episodeID)
        ElseIf pageURL.Host.EndsWith("mangahigh.tv") AndAlso (pageURL.LocalPath.StartsWith("/episode") Or pageURL.LocalPath.StartsWith("/preview/episode")) Then
            FoundLinks = GetPlaylist(pageURL.ToString)
        ElseIf Contents.Contains("options.populateNote = ") Or Contents.Contains("options.populateContent = ") Then
            Try
                Dim rawUrl As String = Regex.Match(Contents, "options\.populate(?:Note|Content) = [""']([^""']+)[""']").Groups(1).Value
                FoundLinks = GetPlaylist(Uri.UriSchemeHttp & Uri.SchemeDelimiter & rawUrl)
            Catch ex As Exception
            End Try
        End If

        ' When no branch matches, an empty list is returned; only an empty page returns Nothing.
        Return FoundLinks
    End Function

    Public Function BuildCommandsFromJson(ByVal episodeID As String) As Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim FoundLinks As New Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        ' The episode ID sits between two table strings to form the request address; an empty
        ' reply returns Nothing.
        Dim JSONString As String = Captvty.Functions.cgs(StringTable.aug(-352516010) & episodeID & StringTable.aug(-352515933), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(JSONString) Then Return Nothing

        Dim JSON As JObject = JsonConvert.DeserializeObject(JSONString)
        Dim studio As String = CType(JSON("studio"), String)

        Dim avail As New Dictionary(Of String, String)
        ' Keys are probed in options order; a missing or non-string token is skipped by either the
        ' empty check or the catch.
        For Each quality In options.Keys
            Try
                Dim url As String = CType(JSON(quality), String)
                If Not String.IsNullOrEmpty(url) Then avail.Add(quality, url)
            Catch
            End Try
        Next

        For Each entry In avail
            ' The f query parameter names the file: for studio S and a URL containing
            ' &f=clip1&q=2, the entry is named S_clip1.
            Dim matches As MatchCollection = Regex.Matches(entry.Value, "&f=([^&]+)")
            ' Double quotes in the URL become %22 so they cannot end the quoted -u argument; for
            ' example, a"b is passed as "a%22b". The arguments end with a pipe sign followed by
            ' the proxy description.
            Dim found As New Captvty.StreamProviderSelector.FoundFileCommandLine(entry.Value, studio & "_" & matches(0).Groups(1).Value, "Moeishen", New ProcessStartInfo(AppConfig.StoreFolderPath3, "-q -u """ & entry.Value.Replace("""", "%22") & """ -o - | """ & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
            found.SetSelected(True)
            ' The quality label is the options value for the JSON key that supplied this URL.
            found.SetQuality(options(entry.Key))
            FoundLinks.Add(found)
        Next

        Return FoundLinks
    End Function

    ''' <summary>
    ''' Fetches JSON for the encoded string. With returnHLS the data field is returned as is;
    ''' otherwise one substring of that address is swapped, the new address is fetched, and its raw
    ''' text is returned. Errors inside the Try give Nothing, but the first fetch lies outside it.
    ''' </summary>
    Public Shared Function ResolveVideoUrl(ByVal encodedString As String, ByVal returnHLS As Boolean) As String
        Dim retVal As String
        Dim jsonStr As String = Captvty.Functions.cgs(StringTable.aug(-352516010) & encodedString & StringTable.aug(-352515310), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        Try
            Dim jObj As JObject = JsonConvert.DeserializeObject(jsonStr)

            If returnHLS Then Return CType(jObj("data"), String)

            Dim playlistUrl As String = jObj("data").ToString.Replace(StringTable.aug(-352515218), StringTable.aug(-352515235))
            jsonStr = Captvty.Functions.cgs(playlistUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            retVal = jsonStr
        Catch
            retVal = Nothing
        End Try

        Return retVal
    End Function

    Private Function GetPlaylist(ByVal encodedString As String) As Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim FoundLinks As New Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        ' The first application/json script block is matched whole, then its opening and closing
        ' tags are stripped, leaving only the JSON text; a page without such a block leaves an
        ' empty string.
        Dim jsonStr As String = Regex.Replace(Regex.Replace(Regex.Match(Captvty.Functions.cgs(encodedString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing), "<script type=""application/json""" & ">([^<]+)</script>", RegexOptions.Multiline Or RegexOptions.IgnoreCase).Groups(0).Value, "<script type=""application/json""" & ">", String.Empty), "</script>", String.Empty)
        Dim JObj As JObject = JsonConvert.DeserializeObject(jsonStr)
        Dim hasHLS As Boolean = False
        ' In the first pass, if any property's value (ignoring its query string) ends in .m3u8,
        ' MP4 links are dropped later; the per-property catch skips values whose path cannot be
        ' examined.
        For Each JTok In JObj.Children()
            Dim jProp As JProperty = CType(JTok, JProperty)

            Try
                If IO.Path.GetExtension(jProp.Value.ToString.Split("?"c)(0)) = ".m3u8" Then
                    hasHLS = True
                    Exit For
                End If
            Catch
            End Try
        Next
        For Each JTok In JObj.Children()
            Dim jProp As JProperty = CType(JTok, JProperty)

            ' Only string-valued properties whose name contains the table string are considered.
            If Not (jProp.Name.Contains(StringTable.aug(-352530430)) AndAlso jProp.Value.Type = JTokenType.String) Then Continue For
            Dim linkStr As String = CType(jProp.Value, String)
            If String.IsNullOrWhiteSpace(linkStr) Then Continue For
            Dim linkURL As String = linkStr.Split("?"c)(0)
            Dim sflv As New Captvty.StreamProviderSelector.FoundFileCommandLine

            ' HLS links are named after the file in the path, so .../master.m3u8?t=1 gives master,
            ' and they get no quality label.
            If IO.Path.GetExtension(linkURL) = ".m3u8" Then
                sflv = New Captvty.StreamProviderSelector.FoundFileCommandLine(linkStr, IO.Path.GetFileNameWithoutExtension(linkURL), StringTable.aug(-352578159), DownloaderKind.AppleHTTPLiveStreaming, Nothing, Nothing, True, Nothing, Nothing)
            Else
                ' MP4 links are kept only when the first pass found no HLS link; any other
                ' extension is skipped.
                If IO.Path.GetExtension(linkURL) <> ".mp4" OrElse hasHLS Then Continue For

                sflv = New Captvty.StreamProviderSelector.FoundFileCommandLine(linkStr, IO.Path.GetFileNameWithoutExtension(linkURL), "Moeishen", New ProcessStartInfo(AppConfig.StoreFolderPath3, "-q -u """ & linkStr.Replace("""", "%22") & """ -o - | """ & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                ' The property name must be a key of options, which supplies the quality label.
                sflv.SetQuality(options(jProp.Name))
            End If

            sflv.SetSelected(True)
            ' The property name given to SetSortKey is read back by the sort below.
            sflv.SetSortKey(jProp.Name)
            FoundLinks.Add(sflv)
        Next
        If FoundLinks.Count > 1 Then
            ' Entries are sorted by the position of their sort key among the options keys; a name
            ' not in options gets index -1 and comes first. OrderBy is stable, so entries with
            ' equal keys keep their document order.
            FoundLinks = FoundLinks.OrderBy(Function(elt) options.Keys.ToList.IndexOf(elt.GetSortKey())).ToList
        End If
        Return FoundLinks
    End Function

End Class
