' Resolves episode pages from five host suffixes into a single HTTP Live Streaming download entry.
' GetURL reads the page text through Functions.cgs and finds a connection ID in one of three
' places: an inline script, the player section's attribute, or a follow-up metadata query. It then
' passes that ID to FetchJsonField, whose returned text supplies the stream URL. GetURL uses only
' FetchJsonField; the other shared helpers issue their own API queries and parse the replies with
' Newtonsoft.Json. Each helper wraps its work in a Try and returns Nothing on failure.
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Captvty.DownloadListViewItem

Public NotInheritable Class ApiStreamProvider
    Inherits Captvty.StreamProvider

    Public Overrides Function ToString() As String
        Return "Captvton"
    End Function

    ''' <summary>
    ''' This is a suffix match, so any subdomain of the listed hosts is accepted; GetURL later
    ''' branches on the same suffixes.
    ''' </summary>
    Public Overrides Function HandlesThisDomain(ByVal host As String) As Boolean
        Return host.EndsWith("captvton.tv") OrElse host.EndsWith("teevee.tv") OrElse host.EndsWith("cradle.tv") OrElse host.EndsWith("moeishi.tv") OrElse host.EndsWith("fragile.tv")
    End Function

    Public Overrides Function GetURL(ByVal pageURL As Uri) As Collections.Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        ' An empty or missing page ends resolution at once with Nothing rather than an empty list.
        Dim Contents As String = Captvty.Functions.cgs(pageURL.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(Contents) Then Return Nothing

        Dim FoundLinks As New Collections.Generic.List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        ' This is the fast path: an inline assignment such as connectionID = "abc" yields abc in
        ' group 1. With no match the group value is an empty string, which sends control into the
        ' HTML fallback.
        Dim connectionID As String = Regex.Match(Contents, "connectionID = ""([^""]+)""").Groups(1).Value

        If String.IsNullOrWhiteSpace(connectionID) Then
            Dim docHTML As New HtmlAgilityPack.HtmlDocument
            docHTML.LoadHtml(Contents)
            ' Without the player section there is nothing to resolve, so the method returns
            ' Nothing.
            Dim playerNode = docHTML.DocumentNode.SelectSingleNode("//section[@id='episode-player']")
            If playerNode Is Nothing Then Return Nothing
            connectionID = playerNode.Attributes("data-connection-id").Value

            ' A protocol-relative value such as //xyz becomes xyz; Replace removes every '//' in
            ' the string, not only the leading one.
            If connectionID.StartsWith("//") Then
                connectionID = connectionID.Replace("//", Nothing)
            Else
                ' Otherwise the page path minus its leading slash is used as the embed code, so
                ' /ab12 gives ab12, and the reply's data field becomes the connection ID. From
                ' here on, Contents holds that JSON reply instead of the page.
                Dim metadataQuery = "http://api.vodvortex.com/api/episode_embedded?version=3.16&embed_code=" & pageURL.AbsolutePath.Substring(1)
                Contents = Captvty.Functions.cgs(metadataQuery, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                connectionID = CType(JObject.Parse(Contents)("data"), String)
            End If
        End If

        ' For these two hosts the ID is replaced by the file: '...' value found in Contents, which
        ' by now may be either the page or the metadata reply; no match leaves an empty ID.
        If pageURL.Host.EndsWith("moeishi.tv") Then
            connectionID = Regex.Match(Contents, "file: '([^']+)'").Groups(1).Value
        ElseIf pageURL.Host.EndsWith("fragile.tv") Then
            connectionID = Regex.Match(Contents, "file: '([^']+)'").Groups(1).Value
        End If

        ' Any exception in the lookup or in building the link falls through to the final Return
        ' Nothing.
        Try
            Dim jsonStr As String
            ' Both calls pass the same version argument; only the key differs between this host
            ' and the rest.
            If pageURL.Host.EndsWith("captvton.tv") Then
                jsonStr = FetchJsonField(connectionID, StringTable.aug(-352461468), StringTable.aug(-352461485))
            Else
                jsonStr = FetchJsonField(connectionID, StringTable.aug(-352461468), StringTable.aug(-352461503))
            End If
            If jsonStr Is Nothing Then Return Nothing
            ' Only the first comma-separated piece is searched, and underscores are trimmed from
            ' both ends of the url value, so url:"_a_" becomes a.
            Dim linkURL As String = Regex.Match(jsonStr.Split(","c)(0), "url:""([^""]+)""").Groups(1).Value.Trim("_"c)

            ' The entry keeps the whole field text as its first argument, is marked as an HTTP
            ' Live Streaming download and carries the page URL.
            Dim foundFile1 As New Captvty.StreamProviderSelector.FoundFileCommandLine(jsonStr, linkURL, StringTable.aug(-352578159), DownloaderKind.AppleHTTPLiveStreaming, pageURL.ToString, AddressHelper.ResolveAddress(StringTable.aug(-352579885)), True, Nothing, Nothing)
            FoundLinks.Add(foundFile1)
            Return FoundLinks
        Catch
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Declared As Object, but it returns either the field's text or Nothing.
    ''' </summary>
    Public Shared Function FetchJsonField(ByVal ConnectionID As String, ByVal version As String, ByVal key As String) As Object
        Try
            Dim JSON As JObject = JsonConvert.DeserializeObject(Captvty.Functions.cgs(String.Format(StringTable.aug(-352461405), ConnectionID, version, key), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.aug(-352579885)), Nothing))

            ' Or evaluates both sides. Comparing the error text with 0 converts it to a number, so
            ' an error of "0" passes and "3" returns Nothing. A missing error key, or text that
            ' cannot be converted, throws and is caught below.
            If JSON("error").ToString <> 0 Or JSON(StringTable.aug(-352530430)).Type = JTokenType.Null Then Return Nothing

            Return JSON(StringTable.aug(-352530430)).ToString
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Shared Function FetchConfig() As JObject
        Try
            ' A reply that is not a JSON object fails the assignment to JObject; that exception
            ' and any fetch failure both yield Nothing.
            Dim JSON As JObject = JsonConvert.DeserializeObject(Captvty.Functions.cgs(String.Format("http://api.vodvortex.com/api/{0}?data={1}", "get_html_player", StringTable.aug(-352461646)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, StringTable.aug(-352461581)))
            Return JSON
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Shared Function FetchJsonWithOption(ByVal ConnectionID As String, ByVal ssl As Boolean) As JObject
        Try
            ' The ssl flag is inverted and written as text, so ssl True places "False" between the
            ' two table strings in the data parameter.
            Dim JSON As JObject = JsonConvert.DeserializeObject(Captvty.Functions.cgs(String.Format("http://api.vodvortex.com/api/{0}?data={1}", ConnectionID, StringTable.aug(-352461600) & CStr(Not ssl) & StringTable.aug(-352461606)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, StringTable.aug(-352461581)))
            Return JSON
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Shared Function FetchJson(ByVal ConnectionID As String) As JObject
        Try
            ' The connection ID is inserted after embed_code= inside the data parameter without
            ' escaping.
            Dim JSON As JObject = JsonConvert.DeserializeObject(Captvty.Functions.cgs(String.Format("http://api.vodvortex.com/api/episode_embedded?data=embed_code={0}", ConnectionID), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing))
            Return JSON
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Shared Function FindJsonValue(ByVal JSON As JObject, ByVal connectionID As String) As String
        Try
            ' Picks the first element of the data array whose embed_code equals connectionID and
            ' returns its studio. With no match, FirstOrDefault gives Nothing, indexing it throws,
            ' and the catch turns that into Nothing.
            Return CStr(JSON("data").Where(Function(p) String.Equals(CStr(p("embed_code")), connectionID)).FirstOrDefault()("studio"))
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

End Class
