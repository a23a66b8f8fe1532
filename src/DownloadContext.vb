''' <summary>
''' The programme a download request works on.
''' </summary>
Public NotInheritable Class DownloadContext
    Public Item As ChannelListItem
    Public Title As String

    ''' <param name="other">A context to copy, or Nothing for an empty one.</param>
    Public Sub New(ByVal other As DownloadContext)
        If other IsNot Nothing Then
            Item = other.Item
            Title = other.Title
        End If
    End Sub
End Class
