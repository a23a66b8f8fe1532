''' <summary>
''' The sources a programme offers, from which one is picked.
''' </summary>
Public NotInheritable Class SourceFilter
    Public Tags As New List(Of Main.ImageSource)

    ''' <summary>
    ''' A source that can be fetched: it has an address.
    ''' </summary>
    Public Function IsMatch(source As Main.ImageSource) As Boolean
        Return Not String.IsNullOrEmpty(source.Path)
    End Function
End Class
