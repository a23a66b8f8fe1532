''' <summary>
''' A second lookup of hidden texts, served by the same stand-in as StringTable.
''' </summary>
Friend NotInheritable Class x
    Public Shared Function hh(id As Integer) As String
        Return StringTable.aug(id)
    End Function
End Class
