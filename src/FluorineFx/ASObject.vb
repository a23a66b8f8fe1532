Namespace FluorineFx
    ''' <summary>
    ''' An AMF object: its members by name and the class name it goes under (empty or Nothing for an
    ''' anonymous object).
    ''' </summary>
    Public NotInheritable Class ASObject
        Inherits Dictionary(Of String, Object)

        Public ReadOnly Property TypeName As String

        Public Sub New()
        End Sub

        Public Sub New(typeName As String)
            Me.TypeName = typeName
        End Sub
    End Class
End Namespace
