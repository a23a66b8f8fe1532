''' <summary>
''' The programme a download request works on, shared with the OSD it opens.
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

    ''' <summary>
    ''' Shows the OSD "channel >> title" for this programme. Runs on the window's thread.
    ''' </summary>
    Public Function GetCaptionForm() As CaptionForm
        Return New CaptionForm(Title, AppData.ChannelLabels(CInt(Item.Length2() - 1UI)), Nothing)
    End Function

    Public Function GetCaptionForm2() As CaptionForm
        Return GetCaptionForm()
    End Function

    Public Function GetCaptionForm3() As CaptionForm
        Return GetCaptionForm()
    End Function
End Class
