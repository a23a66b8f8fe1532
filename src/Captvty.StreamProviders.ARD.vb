' Finds the stream behind a page on one domain. It fetches the page HTML, reads an HTML-escaped
' JSON blob from one element's attribute, and takes the stream URL from a single JSON field. The
' result is one entry whose ProcessStartInfo runs AppConfig.DownloaderPath on that URL, with the
' proxy description appended.
Imports System.Net
Imports Newtonsoft.Json.Linq

Public NotInheritable Class HtmlJsonStreamProvider
    Inherits Captvty.StreamProvider

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return StringTable.aug(-352460769)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        Return domain.EndsWith(StringTable.aug(-352460795))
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

        ' A missing node gives Nothing here. A missing attribute gives an empty string. Both
        ' return Nothing below.
        Dim mediaJson As String = document.DocumentNode.SelectSingleNode(StringTable.aug(-352460677))?.GetAttributeValue(StringTable.aug(-352460623), String.Empty)
        If String.IsNullOrEmpty(mediaJson) Then
            Return Nothing
        End If

        ' The attribute holds HTML-escaped JSON, so entities must be decoded before JToken.Parse
        ' can read it.
        mediaJson = WebUtility.HtmlDecode(mediaJson)

        Dim streamUrl As String = JToken.Parse(mediaJson).Value(Of String)(StringTable.aug(-352460636))
        ' The title is the last path segment. If the separator is absent, LastIndexOf gives -1,
        ' Substring starts at 0, and the whole LocalPath is used.
        Dim title As String = pageUri.LocalPath.Substring(pageUri.LocalPath.LastIndexOf(StringTable.aug(-352557445), System.StringComparison.Ordinal) + 1)

        ' Literal double quotes in the URL become %22, so none reaches the argument string
        ' unescaped.
        Return New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine) From {New Captvty.StreamProviderSelector.FoundFileCommandLine(streamUrl, title, StringTable.aug(-352573601), New ProcessStartInfo(AppConfig.DownloaderPath, StringTable.aug(-352566937) & streamUrl.Replace("""", "%22") & StringTable.aug(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)}
    End Function
End Class
