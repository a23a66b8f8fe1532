''' <summary>
''' A site the custom-address page can read: it tells whether it handles a host (or a search
''' prefix) and lists the streams found behind a page address.
''' </summary>
Public MustInherit Class StreamProvider

    Public Sub New()
    End Sub

    ''' <summary>
    ''' True when this provider reads pages of the host.
    ''' </summary>
    Public MustOverride Function HandlesThisDomain(host As String) As Boolean

    ''' <summary>
    ''' The streams of the page, or Nothing to let the next provider try.
    ''' </summary>
    Public MustOverride Function GetURL(pageUri As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)

    ''' <summary>
    ''' True when this provider answers searches written "scheme:text" (the scheme with its colon).
    ''' </summary>
    Public Overridable Function HandlesThisScheme(scheme As String) As Boolean
        Return False
    End Function

    Public Overridable Function GetURLFromSearch(text As String) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Return Nothing
    End Function

End Class
