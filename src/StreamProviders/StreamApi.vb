Imports Newtonsoft.Json.Linq

Namespace StreamProviders

    ''' <summary>
    ''' The query parts of the programme API of channel 18; once Authenticate has run, each query
    ''' carries the session token.
    ''' </summary>
    Public NotInheritable Class StreamApi

        ' The query texts and the token address are hidden in the original and the tree holds no
        ' value for them: the requests then fail and the listing takes its error path.
        Private Shared ReadOnly DefaultQuery As String = Nothing
        Private Shared ReadOnly CategoriesQuery As String = Nothing
        Private Shared ReadOnly ProgramQueryFormat As String = Nothing
        Private Shared ReadOnly TokenUrl As String = Nothing

        Private Shared _token As String

        Private Sub New()
        End Sub

        Public Shared Function GetDefaultQuery() As String
            Return WithToken(DefaultQuery)
        End Function

        Public Shared Function GetCategoriesQuery() As String
            Return WithToken(CategoriesQuery)
        End Function

        Public Shared Function GetProgramQuery(programId As String) As String
            If ProgramQueryFormat Is Nothing Then Return Nothing
            Return WithToken(String.Format(ProgramQueryFormat, Uri.EscapeDataString(programId)))
        End Function

        ''' <summary>
        ''' Asks the API for a session token and keeps it for the next queries; an empty or
        ''' unreadable answer keeps the previous one.
        ''' </summary>
        Public Shared Sub Authenticate()
            If TokenUrl Is Nothing Then Return
            Dim json As String = Functions.cgs(TokenUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Text.Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
            If String.IsNullOrEmpty(json) Then Return
            Try
                Dim token As String = JToken.Parse(json).Value(Of String)("token")
                If Not String.IsNullOrEmpty(token) Then _token = token
            Catch ex As Newtonsoft.Json.JsonException
            Catch ex As InvalidCastException
            End Try
        End Sub

        Private Shared Function WithToken(query As String) As String
            If query Is Nothing OrElse _token Is Nothing Then Return query
            Return query & If(query.Contains("?"), "&", "?") & "token=" & Uri.EscapeDataString(_token)
        End Function

    End Class

End Namespace
