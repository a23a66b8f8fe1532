Public NotInheritable Class Base64

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The UTF-8 text that the Base64 data encodes.
    ''' </summary>
    Public Shared Function base64Decode(data As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(data))
    End Function

End Class
