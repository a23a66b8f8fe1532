Imports System.Net
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports i = StringTable

Public NotInheritable Class DynamicStreamProvider : Inherits StreamProvider

    Public Overrides Function ToString() As String
        Return i.aug(-352462551)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        Return domain.EndsWith(i.aug(-352462566))
    End Function

    Public Overrides Function GetURL(pageUri As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim html As String = Functions.cgs(pageUri.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If
        Dim studioId As String = Regex.Match(html, i.aug(-352462582)).Groups(1).Value
        Dim url As String = i.aug(-352462471) + studioId + i.aug(-352462522)

        html = Functions.cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim fpnc As New List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim filename As String = DirectCast(JsonConvert.DeserializeObject(html), JObject).Item(i.aug(-352462406)).Item(i.aug(-352462417))

        html = Functions.cgs(filename, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        If html.Contains(i.aug(-352566178)) Then

            Dim downloadPrefix As String = Regex.Match(html, i.aug(-352462439), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value.Trim

            Dim downloadSuffix As String = WebUtility.HtmlDecode(Regex.Match(html, i.aug(-352462347), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value.Trim)

            fpnc.Add(New StreamProviderSelector.FoundFileCommandLine(downloadPrefix + downloadSuffix,
                                                                     System.IO.Path.GetFileNameWithoutExtension(filename),
                                                                     i.aug(-352573615),
                                                                     New ProcessStartInfo(AppConfig.MediaPlayerPath,
                                                                                          i.aug(-352540127) & downloadPrefix & i.aug(-352462377) & downloadSuffix.Substring(1) & i.aug(-352566937)),
                                                                     Nothing,
                                                                     Nothing,
                                                                     Nothing))
        Else
            fpnc.Add(New StreamProviderSelector.FoundFileCommandLine(filename,
                                                                     System.IO.Path.GetFileNameWithoutExtension(filename.Split("?"c)(0)),
                                                                     i.aug(-352573615),
                                                                     DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming,
                                                                     pageUri.ToString,
                                                                     Nothing,
                                                                     False,
                                                                     Nothing,
                                                                     Nothing))
        End If

        Return fpnc

    End Function

End Class
