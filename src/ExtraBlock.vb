''' <summary>
''' The extra block of a MediaFrame: a length byte, then that many bytes.
''' </summary>
Public NotInheritable Class ExtraBlock
    Private ReadOnly _data As Byte()

    Public Sub New(data As Byte(), position As Integer)
        Dim length As Integer = Math.Min(CInt(data(position)), data.Length - position - 1)
        _data = New Byte(length - 1) {}
        Buffer.BlockCopy(data, position + 1, _data, 0, length)
    End Sub

    ''' <summary>
    ''' The bytes the block takes, its length byte included.
    ''' </summary>
    Public Function yy() As Integer
        Return 1 + _data.Length
    End Function
End Class
