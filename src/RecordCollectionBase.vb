''' <summary>
''' A PSI section: reads the common section header, then the derived class parses its entries
''' into GetItems().
''' </summary>
Public MustInherit Class RecordCollectionBase(Of T)
    Implements IEnumerable(Of T)

    Protected _position As Integer
    Protected _sectionStart As Integer
    Protected _tableIdExtension As UShort
    Private _sectionLength As Integer
    Private ReadOnly _items As New List(Of T)()

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Reads table id, section length, table id extension, version, section number and last
    ''' section number, leaving _position at the first byte after them.
    ''' </summary>
    Protected Sub New(data As Byte(), start As Integer, section As Integer)
        _sectionStart = start
        _sectionLength = ((data(start + 1) And &HF) << 8) Or data(start + 2)
        _tableIdExtension = CUShort((CInt(data(start + 3)) << 8) Or data(start + 4))
        _position = start + 8
    End Sub

    ''' <summary>
    ''' The whole section from its table id, CRC included.
    ''' </summary>
    Public Function GetSectionLength() As Integer
        Return 3 + _sectionLength
    End Function

    Public Function GetItems() As IList(Of T)
        Return _items
    End Function

    Protected Property wx As Integer
        Get
            Return _position
        End Get
        Set(value As Integer)
            _position = value
        End Set
    End Property

    Protected ReadOnly Property wz As Integer
        Get
            Return _sectionStart
        End Get
    End Property

    Protected Property xa As UShort
        Get
            Return _tableIdExtension
        End Get
        Set(value As UShort)
            _tableIdExtension = value
        End Set
    End Property

    Protected Function xh() As Integer
        Return GetSectionLength()
    End Function

    Protected Function dxn() As List(Of T)
        Return _items
    End Function

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return _items.GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function
End Class
