Namespace StreamProviders
''' <summary>
''' Turns a page URL into a list of launchable stream entries. It fetches the page and hands the
''' whole job to MirrorStreamProvider when either marker string appears. Otherwise it pulls a link
''' and a trailing fragment out with regexes, fetches the linked page to find an XML address, then
''' downloads and parses that XML. Each XML item becomes a FoundFileCommandLine, ordered from
''' highest bitrate to lowest, with a different launcher and default selection depending on whether
''' its path starts with the HTTP scheme.
''' </summary>
Public NotInheritable Class beINSPORT
    Inherits StreamProvider

    Public Overrides Function ToString() As String
        Return TextResources.aug(-352553894)
    End Function

    Public Overrides Function HandlesThisDomain(ByVal url As String) As Boolean
        ' Or is not short-circuiting, so both suffix checks always run, and a match on either one
        ' claims the URL.
        Return url.EndsWith(TextResources.aug(-352509735)) Or url.EndsWith(TextResources.aug(-352509747))
    End Function

    Public Overrides Function GetURL(ByVal url As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim sStr As String = Functions.cgs(url.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        ' A failed or empty fetch returns Nothing rather than an empty list, so callers must check
        ' for Nothing.
        If String.IsNullOrEmpty(sStr) Then Return Nothing

        ' When either marker is present, the mirror provider's result is returned as is and none
        ' of the parsing below runs.
        If sStr.Contains(TextResources.aug(-352509151)) Or sStr.Contains(TextResources.aug(-352509182)) Then
            Return (New MirrorStreamProvider().GetURL(url))
        End If


        ' A regex that fails to match yields an empty group value rather than throwing.
        Dim sLink As String = System.Text.RegularExpressions.Regex.Match(sStr, TextResources.aug(-352509082), Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
        Dim sPost As String = System.Text.RegularExpressions.Regex.Match(sStr, TextResources.aug(-352509115), Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value

        ' Resolving against the original url lets a relative link found in the page work.
        sStr = (New Uri(url, sLink)).ToString

        Dim sXML As String = System.Text.RegularExpressions.Regex.Match(Functions.cgs(sStr, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing), TextResources.aug(-352509018)).Groups(1).Value
        ' sPost is appended after resolution, so it reaches the request exactly as it was
        ' captured.
        sStr = (New Uri(url, sXML)).ToString & sPost

        Dim sData As String = Functions.cgs(sStr, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(sData) Then Return Nothing

        sData = sData.Trim

        Dim files As New List(Of StreamProviderSelector.FoundFileCommandLine)

        Using sr As New IO.StringReader(sData)
            Dim settings As New Xml.XmlReaderSettings()
            ' Ignoring DTDs and clearing the resolver keeps parsing from loading external entities
            ' or documents.
            settings.DtdProcessing = Xml.DtdProcessing.Ignore
            settings.XmlResolver = Nothing
            Using xr As Xml.XmlReader = Xml.XmlReader.Create(sr, settings)
                Dim ele As New Xml.XPath.XPathDocument(xr)
                Dim eln As Xml.XPath.XPathNavigator = ele.CreateNavigator
                Dim sTitle As String = eln.SelectSingleNode(TextResources.aug(-352508957)).Value

                ' Bitrates are compared as integers, so 10000 sorts above 9000 where a string
                ' comparison would not, and ToArray fixes the order before the loop runs.
                For Each item In eln.Select(TextResources.aug(-352508968)).Cast(Of Xml.XPath.XPathNavigator).OrderByDescending(Function(ByVal node As Xml.XPath.XPathNavigator) CInt(node.SelectSingleNode(TextResources.aug(-352566296)).ToString)).ToArray

                    Dim sPath As String = item.SelectSingleNode(TextResources.aug(-352508979)).ToString
                    ' StartsWith "http" also matches "https" paths, so both get this branch.
                    If sPath.StartsWith(Uri.UriSchemeHttp) Then
                        Dim sBitrate As String = item.SelectSingleNode(TextResources.aug(-352566296)).ToString

                        ' The label shows the bitrate divided by 1000 and floored, so 1500000
                        ' appears as 1500, while the info below divides by 1024.
                        Dim s1 As New StreamProviderSelector.FoundFileCommandLine(sPath, sTitle & TextResources.aug(-352583569) & Math.Floor(CInt(sBitrate) / 1000) & TextResources.aug(-352569686), TextResources.aug(-352573601), New ProcessStartInfo(AppConfig.StoreFolderPath3, TextResources.aug(-352566937) & sPath & TextResources.aug(-352505718) & ProxySettings.GetProxyDescription), Nothing, Nothing, Nothing)
                        ' HTTP entries start unselected, and their launcher arguments carry the
                        ' current proxy description.
                        s1.SetSelected(False)
                        s1.SetQuality(TextResources.aug(-352573524))
                        s1.SetInfo(TextResources.aug(-352509407) & (CDbl(sBitrate) / 1024).ToString(TextResources.aug(-352509423), Functions.cgn) & TextResources.aug(-352509410))
                        files.Add(s1)
                    Else
                        Dim sBitrate As String = item.SelectSingleNode(TextResources.aug(-352566296)).ToString

                        Dim s1 As New StreamProviderSelector.FoundFileCommandLine(sPath, sTitle & TextResources.aug(-352583569) & Math.Floor(CInt(sBitrate) / 1000) & TextResources.aug(-352569686), TextResources.aug(-352573615), New ProcessStartInfo(AppConfig.StoreFolderPath2, TextResources.aug(-352540127) & sPath & TextResources.aug(-352566937)), Nothing, Nothing, Nothing)
                        ' Non-HTTP entries start preselected and use a different launcher path
                        ' with no proxy argument.
                        s1.SetSelected(True)
                        s1.SetQuality(TextResources.aug(-352573506))
                        s1.SetInfo(TextResources.aug(-352509407) & (CDbl(sBitrate) / 1024).ToString(TextResources.aug(-352509423), Functions.cgn) & TextResources.aug(-352509410))
                        files.Add(s1)
                    End If
                Next
            End Using
        End Using

        ' If the XML holds no matching items, the list comes back empty rather than Nothing.
        Return files

    End Function

End Class
End Namespace
