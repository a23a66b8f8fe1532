Namespace StreamProviders
    ''' <summary>
    ''' One timed cue of a subtitle file; times in milliseconds.
    ''' </summary>
    Public NotInheritable Class SubtitleCue
        Public Start As Integer
        Public [End] As Integer
        Public Text As New List(Of String)
    End Class
End Namespace
