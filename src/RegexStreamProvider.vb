Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Streamer that finds the media in the site's player page.
''' </summary>
Public NotInheritable Class RegexStreamProvider
    Inherits StreamProvider

    ''' <summary>
    ''' Displays the name of the provider.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return StringTable.aug(-352461295)
    End Function

    ''' <summary>
    ''' Return true if this file can be streamed with this class.
    ''' </summary>
    Public Overrides Function HandlesThisDomain(Domain As String) As Boolean
        Return Domain.EndsWith(StringTable.aug(-352461310))
    End Function

    ''' <summary>
    ''' Reads the HTML source and returns the media URL (if available)
    ''' </summary>
    Public Overrides Function GetURL(Address As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim websiteSource As String = Functions.cgs(Address.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(websiteSource) Then Return Nothing

        ' No match gives an empty id, not Nothing, and the request below is still sent.
        Dim videoId As String = Regex.Match(websiteSource, StringTable.aug(-352461297)).Groups(1).Value
        websiteSource = Functions.cgs(StringTable.aug(-352461203) & videoId, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, AddressHelper.ResolveAddress(StringTable.aug(-352579880)), Nothing)
        ' The answer must contain at least one of the two markers, otherwise there is nothing to
        ' list.
        If String.IsNullOrEmpty(websiteSource) OrElse (Not websiteSource.Contains(StringTable.aug(-352461147)) AndAlso Not websiteSource.Contains(StringTable.aug(-352461163))) Then Return Nothing

        Dim title As String = Regex.Match(websiteSource, StringTable.aug(-352461184), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
        Dim prefix As String = Regex.Match(websiteSource, StringTable.aug(-352461065), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
        ' Entities are decoded, e.g. "&amp;" becomes "&", and the separator is added only when a
        ' prefix exists, so titles never start with it.
        If Not String.IsNullOrEmpty(prefix) Then
            prefix = WebUtility.HtmlDecode(prefix) & StringTable.aug(-352529583)
        End If
        ' Relative or empty matches give Nothing, so only absolute, escaped URLs reach the command
        ' line.
        Dim streamUrl As String = ToCommandLineUrl(Regex.Match(websiteSource, StringTable.aug(-352461079), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value)
        If streamUrl Is Nothing Then Return Nothing

        Return New List(Of StreamProviderSelector.FoundFileCommandLine)(New StreamProviderSelector.FoundFileCommandLine() {
            New StreamProviderSelector.FoundFileCommandLine(streamUrl,
                                                            prefix & title,
                                                            StringTable.aug(-352573601),
                                                            New ProcessStartInfo(AppConfig.StoreFolderPath3, StringTable.aug(-352566937) & streamUrl & StringTable.aug(-352505718) & ProxySettings.GetProxyDescription()),
                                                            Nothing, Nothing, Nothing)})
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
