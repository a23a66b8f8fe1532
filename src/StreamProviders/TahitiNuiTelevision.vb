' Turns a Tahiti Nui Television page into at most one launchable entry. GetURL parses the HTML
' that Functions.cgs returns for the page and finds the iframe with id extern. It reads rec_number
' and password from that frame's query and builds a media path from them. The text returned for
' that path must itself be an absolute URL, and ToCommandLineUrl checks it before it goes into the
' process arguments. A missing piece at any step makes GetURL return Nothing.
Imports System.Net
Imports HtmlAgilityPack
Imports Newtonsoft.Json.Linq
Namespace StreamProviders
    Public NotInheritable Class TahitiNuiTelevision
        Inherits StreamProvider

        Public Overrides Function ToString() As String
            Return "Tahiti Nui Television"
        End Function

        Public Overrides Function HandlesThisDomain(domain As String) As Boolean
            Return domain.EndsWith(TextResources.aug(-352463475))
        End Function

        Public Overrides Function GetURL(URL As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
            Dim URL1 = URL.ToString
            Dim Source = Functions.cgs(URL1, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            If String.IsNullOrEmpty(Source) Then Return Nothing
            Dim doc As New HtmlDocument()
            doc.LoadHtml(Source)
            Dim frameURL As String
            If doc.DocumentNode.SelectSingleNode("//iframe[@id='extern']") Is Nothing Then Return Nothing
            ' If data-src is absent, the indexer gives no attribute and reading Value throws, so
            ' src is used instead.
            Try
                frameURL = doc.DocumentNode.SelectSingleNode("//iframe[@id='extern']").Attributes("data-src").Value
            Catch ex As Exception
                frameURL = doc.DocumentNode.SelectSingleNode("//iframe[@id='extern']").Attributes("src").Value
            End Try
            Dim Frameuri As Uri = Nothing
            ' A relative src such as /player?x=1 takes the page's scheme and host; a frame without
            ' a query has no parameters to read.
            If Not Uri.TryCreate(URL, frameURL, Frameuri) Then Return Nothing
            If String.IsNullOrEmpty(Frameuri.Query) Then Return Nothing
            ' Substring(1) drops the leading "?"; HtmlDecode turns "&amp;" into "&" before
            ' splitting. Example: "?rec_number=12&amp;password=ab" gives "rec_number=12" and
            ' "password=ab".
            Dim args = WebUtility.HtmlDecode(Frameuri.Query.Substring(1)).Split("&"c)
            Dim recid As String = Nothing, pwd As String = Nothing
            ' Only the two wanted keys are kept, and a repeated key keeps its last value.
            For Each pair As String() In args.Select(Function(x) x.Split("="c))
                Dim key = pair(0)
                If key = "rec_number" Then
                    recid = pair(1)
                ElseIf key = "password" Then
                    pwd = pair(1)
                End If
            Next
            If recid Is Nothing Or pwd Is Nothing Then Return Nothing
            ' With password ab and rec_number 12 the path ends in 1_ab__12.xml: password first,
            ' then two underscores, then the record number.
            Dim newSrc = Functions.cgs(String.Format("tahititelevision.org/includes/modules/players/data/media/1_{0}__{1}.xml", pwd, recid), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            If String.IsNullOrEmpty(newSrc) Then Return Nothing
            ' The returned text becomes the media URL, so it is accepted only as an absolute URI.
            Dim mediaArgument = ToCommandLineUrl(newSrc)
            If mediaArgument Is Nothing Then Return Nothing
            Dim playNode = doc.DocumentNode.SelectSingleNode("//a[@id='play1']")
            Dim playbutton1 = If(playNode Is Nothing, String.Empty, playNode.GetAttributeValue("src", String.Empty))

            Dim f As New List(Of StreamProviderSelector.FoundFileCommandLine)
            f.Add(New StreamProviderSelector.FoundFileCommandLine(newSrc, playbutton1, "Legacy", New ProcessStartInfo(AppConfig.StoreFolderPath3, TextResources.aug(-352566937) + mediaArgument + TextResources.aug(-352505718) + ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing))
            Return f
        End Function

        Private Shared Function ToCommandLineUrl(value As String) As String
            Dim parsed As Uri = Nothing
            If value Is Nothing OrElse Not Uri.TryCreate(value.Trim(), UriKind.Absolute, parsed) Then Return Nothing
            Dim text = parsed.AbsoluteUri
            ' The URL is concatenated into one argument string, so a leftover quote, whitespace or
            ' control character would split it; such values give Nothing.
            If text.IndexOf(""""c) >= 0 OrElse text.Any(Function(c) Char.IsWhiteSpace(c) OrElse Char.IsControl(c)) Then Return Nothing
            Return text
        End Function
    End Class
End Namespace
