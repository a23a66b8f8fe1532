' Finds one adaptive-stream address for a page on the provider's domain and wraps it as a single
' preselected download entry. GetURL parses the page, follows a player element's address and takes
' the first regex group from that player's text. If any step of that path throws, it instead
' derives an id from another element's file name and asks ExtractJsonField for the address.
' BuildSignedUrl builds a time-stamped address from an id on its own and shares no state with the
' other methods.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Streamer for sites that serve Apple's adaptive HTTP-streaming.
''' </summary>
Public NotInheritable Class AppleLiveStreamProvider
    Inherits StreamProvider

    ''' <summary>
    ''' Displays the name of the provider.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return StringTable.aug(-352553880)
    End Function

    ''' <summary>
    ''' Return true if this file can be streamed with this class.
    ''' </summary>
    Public Overrides Function HandlesThisDomain(Domain As String) As Boolean
        ' The match is on the domain's suffix only, so any subdomain of the configured name is
        ' accepted.
        Return Domain.EndsWith(StringTable.aug(-352518110))
    End Function

    ''' <summary>
    ''' Reads the HTML source and returns the media URL (if available)
    ''' </summary>
    Public Overrides Function GetURL(Address As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim results As New List(Of StreamProviderSelector.FoundFileCommandLine)
        Try
            ' Any failure from here on, including a missing node, lands in the outer Catch and
            ' yields Nothing rather than an empty list.
            Dim websiteSource As String = Functions.cgs(Address.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            Dim html As New HtmlAgilityPack.HtmlDocument()
            html.LoadHtml(websiteSource)

            Dim streamUrl As String
            Try
                Dim playerSource As String = html.DocumentNode.SelectSingleNode(StringTable.aug(-352518125)).Attributes(StringTable.aug(-352529592)).Value
                playerSource = Functions.cgs(playerSource, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                ' Groups(1) is empty text when the pattern does not match, and the IsNullOrEmpty
                ' check below rejects that.
                streamUrl = Regex.Match(playerSource, StringTable.aug(-352518019)).Groups(1).Value
            Catch ex As Exception
                ' For example, an attribute ending in "/media/abc123.jpg" gives the id "abc123".
                streamUrl = ExtractJsonField(Path.GetFileNameWithoutExtension(html.DocumentNode.SelectSingleNode(StringTable.aug(-352518052)).Attributes(StringTable.aug(-352529592)).Value))
                Dim liveStream As New Captvty.Downloaders.AppleHTTPLiveStreaming(streamUrl, AddressHelper.ResolveAddress(StringTable.aug(-352579862)))
                ' The stream object is built only to check that the address lists at least one
                ' variant; with none, the page is rejected.
                If liveStream.GetVariantStreams().Count = 0 Then
                    Return Nothing
                End If
            End Try

            Dim title As String = html.DocumentNode.SelectSingleNode(StringTable.aug(-352517973)).InnerText.Trim()
            If String.IsNullOrEmpty(streamUrl) Then
                Return Nothing
            End If

            Dim stream As New StreamProviderSelector.FoundFileCommandLine(streamUrl, title, StringTable.aug(-352578159), DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, Address.ToString(), AddressHelper.ResolveAddress(StringTable.aug(-352579862)), False, Nothing, Nothing)
            stream.SetSelected(True)
            results.Add(stream)
            Return results
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Queries the site's data service for the given id and returns the field of the answer.
    ''' </summary>
    Public Shared Function ExtractJsonField(id As String) As String
        Try
            Dim url As String = String.Format(StringTable.aug(-352518003), id)
            ' Any failure, whether in the fetch, the parse, the cast or a missing field, gives
            ' Nothing, which GetURL then treats as no address.
            Return CStr(DirectCast(JsonConvert.DeserializeObject(Functions.cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)), JObject)(StringTable.aug(-352517341)))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a signed URL with a hexadecimal time stamp.
    ''' </summary>
    Public Shared Function BuildSignedUrl(id As String) As String
        Dim resourcePath As String = StringTable.aug(-352557445) & id & StringTable.aug(-352565863)
        ' Whole seconds since the Unix epoch, rounded, are written below as lower-case hexadecimal
        ' text for the URL.
        Dim timestamp As String = CStr(Math.Round((DateTime.UtcNow - New DateTime(1970, 1, 1, 0, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds))
        timestamp = Hex(timestamp).ToLower()
        ' The text passed to Functions.cgt joins a fixed prefix, the resource path and the hex
        ' time stamp, in that order.
        Dim signature As String = Functions.cgt(StringTable.aug(-352517360) & resourcePath & timestamp)
        Return String.Format(StringTable.aug(-352517253), signature, timestamp, resourcePath)
    End Function

End Class
