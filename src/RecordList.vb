Public NotInheritable Class RecordList
    Inherits RecordCollectionBase(Of Record)

    ''' <summary>
    ''' Creates an empty RecordList.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parses the records in a byte array and stores them in the list.
    ''' </summary>
    Public Sub New(ByVal data() As Byte, ByVal pos As Integer, ByVal length As Integer)
        MyBase.New(data, pos, length)
        ' Parsing stops once fewer than four bytes remain before either end bound; each parsed
        ' Record moves the read position forward by its own ads() value.
        Do While wx < wz + xh() - 4 AndAlso wx < pos + length - 4
            Dim tempsegment = New Record(data, wx)
            wx += tempsegment.ads()
            dxn().Add(tempsegment)
        Loop
    End Sub

    ''' <summary>
    ''' The number of records.
    ''' </summary>
    Public Function RecordCount() As UShort
        Return xa
    End Function

    ''' <summary>
    ''' The number of records.
    ''' </summary>
    Public Sub RecordCount(ByVal value As UShort)
        xa = value
    End Sub
End Class
