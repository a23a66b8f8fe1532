Namespace StreamProviders

    ''' <summary>
    ''' The stream addresses of the M6 group's channels.
    ''' </summary>
    Public NotInheritable Class M6

        ' The stream host is hidden in the original and the tree holds no value for it: dpt then
        ' gives Nothing and the probe fails.
        Private Shared ReadOnly StreamHost As String = Nothing

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The address of a stream path on the stream host, over HTTPS when secure.
        ''' </summary>
        Public Shared Function dpt(path As String, secure As Boolean) As String
            If StreamHost Is Nothing Then Return Nothing
            Return New UriBuilder(If(secure, Uri.UriSchemeHttps, Uri.UriSchemeHttp), StreamHost) With {.Path = path}.Uri.ToString()
        End Function

    End Class

End Namespace
