''' <summary>
''' One entry of a RecordList: a 16-bit id, a 12-bit length, then that many bytes.
''' </summary>
Public NotInheritable Class Record
    Private ReadOnly _id As UShort
    Private ReadOnly _data As Byte()

    Public Sub New(data As Byte(), start As Integer)
        _id = CUShort((CInt(data(start)) << 8) Or data(start + 1))
        Dim length As Integer = Math.Min(((data(start + 2) And &HF) << 8) Or data(start + 3), data.Length - start - 4)
        _data = New Byte(length - 1) {}
        Buffer.BlockCopy(data, start + 4, _data, 0, length)
    End Sub

    ''' <summary>
    ''' The bytes this entry takes, header included.
    ''' </summary>
    Public Function ads() As Integer
        Return 4 + _data.Length
    End Function
End Class
