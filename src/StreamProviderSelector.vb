Imports System.Net

''' <summary>
''' Holds what a stream provider found, and the providers, in the order they are asked.
''' </summary>
Public Class StreamProviderSelector

    ''' <summary>
    ''' One instance of each provider, built once: the sites' own providers first, the general
    ''' page readers last.
    ''' </summary>
    Public Shared ReadOnly Providers As New List(Of StreamProvider) From {
        New StreamProviders.Arte(), New StreamProviders.Brightcove(), New StreamProviders.CanalPlus(),
        New StreamProviders.MTVNetworks(), New StreamProviders.TahitiNuiTelevision(), New StreamProviders.Vimeo(),
        New StreamProviders.beINSPORT(), New ApiStreamProvider(), New AppleLiveStreamProvider(),
        New XmlManifestStreamProvider(), New JsonCdnStreamProvider(), New DynamicStreamProvider(),
        New MirrorStreamProvider(), New XmlStreamProvider(), New HtmlJsonStreamProvider(),
        New HtmlScriptStreamProvider(), New JsonStreamProvider(), New XmlStreamProvider2(),
        New AdobeHdsStreamProvider(), New HlsPlaylistStreamProvider(), New PlaylistStreamProvider(),
        New RegexStreamProvider(), New HtmlStreamProvider()}

    ''' <summary>
    ''' The streams of a page: the chosen provider alone, else each provider that handles its host
    ''' in turn, until one answers; one that returns Nothing passes the page on.
    ''' </summary>
    Public Shared Function FindStreams(pageUri As Uri, Optional chosen As StreamProvider = Nothing) As List(Of FoundFileCommandLine)
        For Each provider As StreamProvider In Providers
            If If(chosen Is Nothing, provider.HandlesThisDomain(pageUri.Host), provider Is chosen) Then
                Dim found As List(Of FoundFileCommandLine) = provider.GetURL(pageUri)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return New List(Of FoundFileCommandLine)()
    End Function

    ''' <summary>
    ''' The streams a search text such as "scheme:words" finds, from the provider of its scheme.
    ''' </summary>
    Public Shared Function Search(text As String) As List(Of FoundFileCommandLine)
        Dim scheme As String = text.Substring(0, text.IndexOf(":"c) + 1)
        For Each provider As StreamProvider In Providers
            If provider.HandlesThisScheme(scheme) Then
                Dim found As List(Of FoundFileCommandLine) = provider.GetURLFromSearch(text)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return New List(Of FoundFileCommandLine)()
    End Function

    ''' <summary>
    ''' One stream found on a page: either a command line for an external tool, or a stream the
    ''' program's own downloaders read (HLS, HDS).
    ''' </summary>
    Public Class FoundFileCommandLine

        Private _url As String
        Private _name As String
        Private _extension As String
        Private _kind As DownloadListViewItem.DownloaderKind = DownloadListViewItem.DownloaderKind.External
        Private _startInfo As ProcessStartInfo
        Private _pageUrl As String
        Private _address As IPAddress
        Private _flag As Boolean
        Private _cookies As CookieContainer
        Private _manifestArgument As String
        Private _isSelected As Boolean
        Private _quality As String
        Private _info As String
        Private _sortKey As String
        Private _isAlternate As Boolean
        Private _subtitleName As String
        Private _hasSub As Boolean
        Private _uid As String
        Private _formatDescription As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A stream saved by an external tool.
        ''' </summary>
        Public Sub New(url As String, name As String, extension As String, startInfo As ProcessStartInfo, pageUrl As String, address As IPAddress, cookies As CookieContainer)
            _url = url
            _name = name
            _extension = extension
            _kind = DownloadListViewItem.DownloaderKind.External
            _startInfo = startInfo
            _pageUrl = pageUrl
            _address = address
            _cookies = cookies
        End Sub

        ''' <summary>
        ''' A stream read by one of the program's downloaders.
        ''' </summary>
        Public Sub New(url As String, name As String, extension As String, kind As DownloadListViewItem.DownloaderKind, pageUrl As String, address As IPAddress, flag As Boolean, cookies As CookieContainer, manifestArgument As String)
            _url = url
            _name = name
            _extension = extension
            _kind = kind
            _pageUrl = pageUrl
            _address = address
            _flag = flag
            _cookies = cookies
            _manifestArgument = manifestArgument
        End Sub

        Public Function GetUrl() As String
            Return _url
        End Function

        ''' <summary>
        ''' Marks the stream as the one to pick first.
        ''' </summary>
        Public Sub SetSelected(selected As Boolean)
            _isSelected = selected
        End Sub

        Public Function GetName() As String
            Return _name
        End Function

        Public Function GetExtension() As String
            Return _extension
        End Function

        Public Function GetPageUrl() As String
            Return _pageUrl
        End Function

        Public Sub SetQuality(quality As String)
            _quality = quality
        End Sub

        Public Sub SetInfo(info As String)
            _info = info
        End Sub

        Public Function GetManifestArgument() As String
            Return _manifestArgument
        End Function

        Public Sub SetSortKey(sortKey As String)
            _sortKey = sortKey
        End Sub

        Public Function GetSortKey() As String
            Return _sortKey
        End Function

        Public Function GetStartInfo() As ProcessStartInfo
            Return _startInfo
        End Function

        Public Function GetKind() As DownloadListViewItem.DownloaderKind
            Return _kind
        End Function

        Public Function GetAddress() As IPAddress
            Return _address
        End Function

        Public Function GetCookies() As CookieContainer
            Return _cookies
        End Function

        Public Function elk() As Boolean
            Return _flag
        End Function

        Public Sub MarkAsAlternate()
            _isAlternate = True
        End Sub

        Public Sub applysubname(name As String)
            _subtitleName = name
        End Sub

        Public Sub SetHasSub(hasSub As Boolean)
            _hasSub = hasSub
        End Sub

        Public Sub SetUid(uid As String)
            _uid = uid
        End Sub

        Public Sub SetFormatDescription(description As String)
            _formatDescription = description
        End Sub

    End Class

End Class
