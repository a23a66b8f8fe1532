' Turns a page on the provider's domain into one download entry per rendition listed in an XML
' playlist. GetURL reads a video id from the page, fetches JSON for that id and builds the title
' from it. It then reads the playlist whose address is derived from a JSON field, and each
' rendition becomes a command-line job for the program at AppConfig.StoreFolderPath3. A failed
' fetch, a missing id or an empty JSON field gives Nothing, while a skipped or unusable playlist
' gives an empty list.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports Newtonsoft.Json.Linq

''' <summary>
''' Streamer that reads the site's playlist of renditions.
''' </summary>
Public NotInheritable Class PlaylistStreamProvider
    Inherits StreamProvider

    ''' <summary>
    ''' Displays the name of the provider.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return StringTable.aug(-352553780)
    End Function

    ''' <summary>
    ''' Return true if this file can be streamed with this class.
    ''' </summary>
    Public Overrides Function HandlesThisDomain(Domain As String) As Boolean
        Return Domain.EndsWith(StringTable.aug(-352460966))
    End Function

    ''' <summary>
    ''' Reads the HTML source and returns the media URLs (if available)
    ''' </summary>
    Public Overrides Function GetURL(Address As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
        ' Starts False, so only the first usable rendition is probed, and its result decides for
        ' the whole playlist.
        Dim checkedAvailability As Boolean

        Dim websiteSource As String = Functions.cgs(Address.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(websiteSource) Then Return Nothing

        Dim html As New HtmlAgilityPack.HtmlDocument()
        html.LoadHtml(websiteSource)

        Dim videoId As String = Nothing
        Dim idNode As HtmlAgilityPack.HtmlNode = html.DocumentNode.SelectSingleNode(StringTable.aug(-352460988))
        ' The preferred node gives the id directly; only when it is absent is the fallback regex
        ' tried.
        If idNode IsNot Nothing Then
            videoId = idNode.GetAttributeValue(StringTable.aug(-352537152), String.Empty)
        Else
            Dim fallbackNode As HtmlAgilityPack.HtmlNode = html.DocumentNode.SelectSingleNode(StringTable.aug(-352460867))
            If fallbackNode IsNot Nothing Then
                videoId = Regex.Match(fallbackNode.GetAttributeValue(StringTable.aug(-352460917), String.Empty), StringTable.aug(-352460806)).Groups(1).Value
            End If
        End If
        ' A blank id, from a missing attribute or a regex that did not match, ends the search
        ' here.
        If String.IsNullOrWhiteSpace(videoId) Then Return Nothing

        websiteSource = Functions.cgs(String.Format(StringTable.aug(-352460821), videoId), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(websiteSource) Then Return Nothing

        Dim json As JObject = JObject.Parse(websiteSource)
        ' A field with no children means there is nothing to list.
        If json(StringTable.aug(-352573643)).Children().Count() = 0 Then Return Nothing

        Dim results As New List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim title As String = CStr(json(StringTable.aug(-352573643))(StringTable.aug(-352572656)))
        ' The second field is appended after a separator only when non-empty, so "Show" with "Part
        ' 2" gives "Show", the separator, then "Part 2".
        If Not String.IsNullOrEmpty(CStr(json(StringTable.aug(-352573643))(StringTable.aug(-352572805)))) Then
            title = title & StringTable.aug(-352572549) & json(StringTable.aug(-352573643))(StringTable.aug(-352572805)).ToString()
        End If

        ' When the playlist address contains the marker text, no playlist is read and the empty
        ' list is returned.
        If Not json(StringTable.aug(-352573643))(StringTable.aug(-352542955)).ToString().Contains(StringTable.aug(-352542976)) Then
            ' DTD processing is set to Ignore so that a DOCTYPE in the playlist does not throw.
            Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore}
            Dim playlist As XPathDocument
            ' Only the extension of the JSON address is swapped, so the playlist is read from the
            ' same location as a different file type.
            Using reader As XmlReader = XmlReader.Create(Path.ChangeExtension(CStr(json(StringTable.aug(-352573643))(StringTable.aug(-352542955))), StringTable.aug(-352542805)), settings)
                playlist = New XPathDocument(reader)
            End Using
            Dim iterator As XPathNodeIterator = playlist.CreateNavigator().Select(StringTable.aug(-352542831))
            While iterator.MoveNext()
                Dim streamUrl As String = ToCommandLineUrl(iterator.Current.SelectSingleNode(StringTable.aug(-352542730)).Value)
                ' Renditions without an absolute address are skipped before their other fields are
                ' read, so they are never probed.
                If streamUrl Is Nothing Then Continue While
                Dim width As Integer = CInt(iterator.Current.SelectSingleNode(StringTable.aug(-352542750)).Value)
                Dim height As Integer = CInt(iterator.Current.SelectSingleNode(StringTable.aug(-352542740)).Value)
                Dim codecs As String = iterator.Current.SelectSingleNode(StringTable.aug(-352542753)).Value.Replace(StringTable.aug(-352543182), StringTable.aug(-352543214))
                Dim bandwidth As Long = CLng(iterator.Current.SelectSingleNode(StringTable.aug(-352543228)).Value)

                If Not checkedAvailability Then
                    ' With these arguments the result of Functions.cgs is read as a status code;
                    ' anything but 200 discards every rendition, including those already added.
                    If CInt(Functions.cgs(streamUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 30000, False, False, Nothing, Nothing)) <> 200 Then
                        Return Nothing
                    End If
                    checkedAvailability = True
                End If

                ' The label is the title followed by width and height, each after a separator, for
                ' example 1280 and 720 in that order; the address is also passed in the program's
                ' arguments together with the proxy description.
                Dim stream As New StreamProviderSelector.FoundFileCommandLine(streamUrl,
                                                                              title & StringTable.aug(-352583569) & CStr(width) & StringTable.aug(-352568788) & CStr(height),
                                                                              StringTable.aug(-352573601),
                                                                              New ProcessStartInfo(AppConfig.StoreFolderPath3, StringTable.aug(-352566937) & streamUrl & StringTable.aug(-352505718) & ProxySettings.GetProxyDescription()),
                                                                              Nothing, Nothing, Nothing)
                stream.SetSelected(True)
                results.Add(stream)
            End While
        End If

        Return results
    End Function

    ''' <summary>
    ''' Returns the absolute, fully escaped form of a URL, or Nothing if it is not an absolute URL.
    ''' </summary>
    Private Shared Function ToCommandLineUrl(url As String) As String
        Dim parsed As Uri = Nothing
        If Not String.IsNullOrWhiteSpace(url) AndAlso Uri.TryCreate(url.Trim(), UriKind.Absolute, parsed) Then
            Return parsed.AbsoluteUri
        End If
        Return Nothing
    End Function

End Class
