' Resolves an MTV Networks page into rtmpdump command lines through a chain of requests. The page
' HTML yields a player iframe, and its query gives an MRSS feed URL. That feed names a second feed
' whose placeholder is filled from the same query, and the second feed's media:content link leads
' to a mediagen XML listing renditions. Each hop overwrites the shared html variable, so the steps
' depend on their order. An empty response or exception ends with Nothing; otherwise renditions
' come back highest bitrate first, each URL quoted by QuoteArgument.
Imports System.Net
Imports System.Text.RegularExpressions

Namespace StreamProviders
    Public NotInheritable Class MTVNetworks : Inherits StreamProvider

        Public Overrides Function ToString() As String
            Return "MTVNetworks (~4 Mbps using mtvnmobile, FLV/H264/AAC)"
        End Function

        Public Overrides Function HandlesThisDomain(ByVal d As String) As Boolean
            Return d.EndsWith("mtv.com") Or d.EndsWith("thedailyshow.com") Or d.EndsWith("comedycentral.com")
        End Function

        Public Overrides Function GetURL(ByVal u As Uri) As System.Collections.Generic.List(Of StreamProviderSelector.FoundFileCommandLine)
            ' An empty or missing page makes this provider return Nothing rather than an empty
            ' list.
            Dim html As String = Functions.GetURL(u.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            If String.IsNullOrEmpty(html) Then
                Return Nothing
            End If

            ' Groups(0) is the whole match, from "<iframe" through the closing quote of src, not
            ' just the address; with no iframe it is empty and a later step throws into the Catch.
            Try
                ' Find iframe
                Dim iframeURL As String = Regex.Match(html, "<iframe[\s]+[^>]*src=""http\:\/\/media\.mtvnservices\.com\/player/zones/[^""]+""", RegexOptions.IgnoreCase).Groups(0).Value

                ' Regex doesn't trim this as part of the match? So, we do this..
                Functions.GetURL(iframeURL, Nothing, Nothing, Nothing, """", html, False, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                ' From here html is treated as a URL with a query string, resolved against
                ' iframeURL and split on & and =.
                If String.IsNullOrEmpty(html) Then
                    Return Nothing
                End If

                ' Get the URL (from the src attribute)
                Dim configUrl As String = New Uri(New Uri(iframeURL), html).ToString

                ' Get mrssUrl param
                For Each [nameValue] As String In html.Substring(html.IndexOf("?") + 1).Split("&"c)
                    ' Only the text between the first and second = is kept; if no mrssUrl pair
                    ' exists, html is left unchanged.
                    If [nameValue].Split("="c)(0) = "mrssUrl" Then
                        html = Uri.UnescapeDataString([nameValue].Split("="c)(1))
                        Exit For
                    End If
                Next

                ' XmlReader.Create with a string loads it as a URI, so this fetches the MRSS feed;
                ' DTDs are ignored rather than rejected.
                Dim x As New Xml.XPath.XPathDocument(Xml.XmlReader.Create(html.ToString, New Xml.XmlReaderSettings With {.DtdProcessing = Xml.DtdProcessing.Ignore}))
                Dim xnav As Xml.XPath.XPathNavigator = x.CreateNavigator
                Dim feedUrl As String = xnav.SelectSingleNode("/feed/group/category/url").Value.Trim

                ' Replace the arg with the real arg
                For Each [nameValue] As String In html.Substring(html.IndexOf("?") + 1).Split("&"c)
                    ' The i value comes from the mrssUrl query now held in html; e.g. i=42 turns a
                    ' feed URL ending in /$Arg into one ending in /42.
                    If [nameValue].Split("="c)(0) = "i" Then
                        feedUrl = feedUrl.Replace("$Arg", [nameValue].Split("="c)(1))
                        Exit For
                    End If
                Next

                html = Functions.GetURL(feedUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then
                    Return Nothing
                End If

                Dim title As String = System.Text.RegularExpressions.Regex.Match(html, "<title[^>]*>([^<]+)</title>", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value.Trim
                ' Strips control characters except line feed (0x0A), so a tab in the title is
                ' removed while a newline stays.
                title = Regex.Replace(title, "[\x00-\x09\x0b-\x1f\x7f]", String.Empty)

                ' Only the first media:content url attribute is used.
                Dim mediaGen As String = System.Text.RegularExpressions.Regex.Match(html, "<media:content[^>]*url=""([^""]+)""", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                ' The url attribute is entity-escaped, so &amp; has to become & before it is
                ' requested.
                mediaGen = System.Net.WebUtility.HtmlDecode(mediaGen)

                html = Functions.GetURL(mediaGen, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then
                    Return Nothing
                End If

                ' Sort out XML
                x = New Xml.XPath.XPathDocument(Xml.XmlReader.Create(New System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(html)), New Xml.XmlReaderSettings With {.DtdProcessing = Xml.DtdProcessing.Ignore}))
                xnav = x.CreateNavigator
                Dim foundFiles As New System.Collections.Generic.List(Of StreamProviderSelector.FoundFileCommandLine)
                ' ValueAsInt throws on a non-numeric bitrate, which abandons the whole result
                ' through the Catch.
                For Each rtmp As Xml.XPath.XPathNavigator In From z As Xml.XPath.XPathNavigator In xnav.Select("/package/video/item/rendition") Order By z.SelectSingleNode("@bitrate").ValueAsInt Descending
                    Dim url As String = rtmp.SelectSingleNode("src").Value
                    ' The name is title.container.type.bitrate; e.g. title Clip, container flv,
                    ' bitrate 1200 gives Clip.flv.<type>.1200.
                    foundFiles.Add(New StreamProviderSelector.FoundFileCommandLine(url, title & "." & rtmp.SelectSingleNode("container").Value & "." & rtmp.SelectSingleNode("type").Value & "." & rtmp.SelectSingleNode("@bitrate").Value, "Rtmpdump (RTMPE)", New ProcessStartInfo(AppConfig.StoreFolderPath2, "-e -r " & QuoteArgument(url) & " -a ondemand"), Nothing, Nothing, Nothing))
                Next
                Return foundFiles
            Catch
            End Try
            ' Reached only after an exception; the empty Catch discards it, so failures look the
            ' same as empty responses.
            Return Nothing
        End Function

        ''' <summary>
        ''' Wraps a value in double quotes for a Windows-style command line: backslashes pass
        ''' through unchanged unless they precede a quote or the closing quote. E.g. a\"b becomes
        ''' "a\\\"b" and c:\d\ becomes "c:\d\\".
        ''' </summary>
        Private Shared Function QuoteArgument(ByVal value As String) As String
            Dim sb As New System.Text.StringBuilder("""")
            Dim backslashes As Integer = 0
            For Each c As Char In value
                If c = "\"c Then
                    backslashes += 1
                ElseIf c = """"c Then
                    ' n backslashes before a quote become 2n+1, so the parser reads n literal
                    ' backslashes followed by an escaped quote.
                    sb.Append("\"c, backslashes * 2 + 1)
                    sb.Append(""""c)
                    backslashes = 0
                Else
                    sb.Append("\"c, backslashes)
                    sb.Append(c)
                    backslashes = 0
                End If
            Next
            ' Trailing backslashes are doubled so the closing quote is not read as escaped.
            sb.Append("\"c, backslashes * 2)
            sb.Append(""""c)
            Return sb.ToString
        End Function
    End Class
End Namespace
