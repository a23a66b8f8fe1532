Imports System.Net
Imports HtmlAgilityPack

''' <summary>
''' Stream provider that scrapes an HTML page and turns each link node it selects into a download
''' entry. Only links whose check call returns 200 are kept.
''' </summary>
Public NotInheritable Class HtmlStreamProvider
    Inherits Captvty.StreamProvider

    Public Overrides Function ToString() As String
        Return StringTable.GetString(-352460395)
    End Function

    Public Overrides Function HandlesThisDomain(e As String) As Boolean
        ' Matches by suffix, so any subdomain of the table's domain string is accepted. The
        ' comparison is case-sensitive.
        Return e.EndsWith(StringTable.GetString(-352460406))
    End Function

    Public Overrides Function GetURL(e As Uri) As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim page, title As String
        Dim nodes As HtmlNodeCollection
        Dim result As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        page = Captvty.Functions.DownloadString(e.ToString(), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        ' An empty download yields Nothing. A parsed page with no matching nodes yields an empty
        ' list instead, so callers can tell the two apart.
        If String.IsNullOrEmpty(page) Then
            Return Nothing
        Else
            Dim doc As New HtmlDocument()
            doc.LoadHtml(page)
            Dim titleNode As HtmlNode = doc.DocumentNode.SelectSingleNode(StringTable.GetString(-352460289))
            title = If(titleNode Is Nothing, String.Empty, titleNode.InnerText)
            ' The title is HTML-decoded so entities don't end up in the file names built below.
            title = WebUtility.HtmlDecode(title)
            nodes = doc.DocumentNode.SelectNodes(StringTable.GetString(-352460334))
            result = New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
            If nodes Is Nothing Then Return result
            For Each node As HtmlNode In nodes
                Dim url As String = node.GetAttributeValue(StringTable.GetString(-352460741), String.Empty)
                ' Each link is fetched again with the eleventh argument set to True, and is kept
                ' only when that call returns 200.
                If 200 = Captvty.Functions.DownloadString(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 0, False, False, Nothing, Nothing) Then
                    ' The file name is the URL path with slashes turned into hyphens and one table
                    ' string removed; for example /show/ep1.mp4 becomes -show-ep1.mp4 before that
                    ' removal.
                    Dim fileName As String = New Uri(url).LocalPath.Replace("/"c, "-"c).Replace(StringTable.GetString(-352540352), Nothing)
                    fileName = fileName.Replace(StringTable.GetString(-352460759), title)
                    ' Double quotes are stripped from the URL before it is placed between two
                    ' table strings in the tool's arguments. The proxy description goes last.
                    Dim found As New Captvty.StreamProviderSelector.FoundFileCommandLine(url, fileName, StringTable.GetString(-352573601), New ProcessStartInfo(AppConfig.StoreFolderPath3, StringTable.GetString(-352566937) & url.Replace("""", "") & StringTable.GetString(-352505718) & ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing)
                    result.Add(found)
                End If
            Next
            Return result
        End If
    End Function
End Class
