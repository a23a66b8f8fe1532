Imports System.IO
Imports System.Text

''' <summary>
''' Writes AMF packets. Each value goes to the writer registered for its type in the table of its
''' encoding, or to that table's fallback writer. Numbers are big-endian.
''' </summary>
Friend Class AmfWriter
    Inherits BinaryWriter

    Private Shared ReadOnly amf0Writers As New Dictionary(Of Type, IPropertyBag)
    Private Shared ReadOnly amf3Writers As New Dictionary(Of Type, IPropertyBag)
    Private Shared ReadOnly amf0Fallback As IPropertyBag = New CollectionAmfEncoder()
    Private Shared ReadOnly amf3Fallback As IPropertyBag = New ObjectAmfWriter()
    Private Shared ReadOnly avmPlus As IPropertyBag = New AvmPlusAmfWriter()

    Shared Sub New()
        Dim number As New NumberAmfEncoder()
        For Each t In {GetType(Byte), GetType(SByte), GetType(Short), GetType(UShort), GetType(Integer), GetType(UInteger), GetType(Long), GetType(ULong), GetType(Single), GetType(Double), GetType(Decimal)}
            amf0Writers(t) = number
        Next
        amf0Writers(GetType(String)) = New StringAmfEncoder()
        amf0Writers(GetType(Char)) = New CharAmfEncoder()
        amf0Writers(GetType(DBNull)) = New NullAmfEncoder()
        amf0Writers(GetType(Array)) = New ArrayAmf0Writer()
        ' AMF0 has no byte array: it switches to AMF3 for one.
        amf0Writers(GetType(FluorineFx.AMF3.ByteArray)) = avmPlus

        Dim int As New IntegerAmfWriter()
        For Each t In {GetType(Byte), GetType(SByte), GetType(Short), GetType(UShort), GetType(Integer)}
            amf3Writers(t) = int
        Next
        Dim dbl As New DoubleAmfWriter()
        For Each t In {GetType(UInteger), GetType(Long), GetType(ULong), GetType(Single), GetType(Double), GetType(Decimal)}
            amf3Writers(t) = dbl
        Next
        amf3Writers(GetType(Boolean)) = New BooleanAmfWriter()
        amf3Writers(GetType(Char)) = New CharAmfWriter()
        amf3Writers(GetType(Array)) = New ArrayAmfWriter()
        Dim bytes As New ByteArrayAmfWriter()
        amf3Writers(GetType(Byte())) = bytes
        amf3Writers(GetType(FluorineFx.AMF3.ByteArray)) = bytes
    End Sub

    Public Sub New(output As Stream)
        MyBase.New(output)
    End Sub

    ''' <summary>
    ''' Writes the packet: version, no headers, then each body with an unknown (-1) length.
    ''' </summary>
    Public Sub WriteMessage(message As AmfMessage)
        WriteBigEndian(BitConverter.GetBytes(message.Version))
        WriteBigEndian(BitConverter.GetBytes(CUShort(0)))
        WriteBigEndian(BitConverter.GetBytes(CUShort(message.Bodies.Count)))
        For Each body In message.Bodies
            ase(body.Target)
            ase(body.Response)
            WriteBigEndian(BitConverter.GetBytes(-1))
            If message.Version = 3 Then
                avmPlus.SetValue(Me, body.GetContent())
            Else
                WriteData(FluorineFx.ObjectEncoding.AMF0, body.GetContent())
            End If
        Next
        Flush()
    End Sub

    Private Sub WriteData(encoding As FluorineFx.ObjectEncoding, value As Object)
        If encoding = FluorineFx.ObjectEncoding.AMF3 Then
            asf(value)
        ElseIf value Is Nothing Then
            ase()
        Else
            FindWriter(amf0Writers, amf0Fallback, value).SetValue(Me, value)
        End If
    End Sub

    Private Shared Function FindWriter(table As Dictionary(Of Type, IPropertyBag), fallback As IPropertyBag, value As Object) As IPropertyBag
        Dim writer As IPropertyBag = Nothing
        Dim t = value.GetType()
        If table.TryGetValue(t, writer) OrElse (t.IsArray AndAlso table.TryGetValue(GetType(Array), writer)) Then
            Return writer
        End If
        Return fallback
    End Function

    Private Sub WriteBigEndian(bytes As Byte())
        If BitConverter.IsLittleEndian Then Array.Reverse(bytes)
        Write(bytes)
    End Sub

    ''' <summary>
    ''' The AMF3 29-bit variable-length integer.
    ''' </summary>
    Private Sub WriteU29(value As Integer)
        value = value And &H1FFFFFFF
        If value < &H80 Then
            Write(CByte(value))
        ElseIf value < &H4000 Then
            Write(CByte((value >> 7) Or &H80))
            Write(CByte(value And &H7F))
        ElseIf value < &H200000 Then
            Write(CByte((value >> 14) Or &H80))
            Write(CByte(((value >> 7) And &H7F) Or &H80))
            Write(CByte(value And &H7F))
        Else
            Write(CByte((value >> 22) Or &H80))
            Write(CByte(((value >> 15) And &H7F) Or &H80))
            Write(CByte(((value >> 8) And &H7F) Or &H80))
            Write(CByte(value And &HFF))
        End If
    End Sub

    ''' <summary>
    ''' AMF3 text without marker, always inline.
    ''' </summary>
    Private Sub WriteUtf8(value As String)
        Dim bytes = Encoding.UTF8.GetBytes(If(value, String.Empty))
        WriteU29((bytes.Length << 1) Or 1)
        Write(bytes)
    End Sub

    ''' <summary>
    ''' One raw byte, such as a marker.
    ''' </summary>
    Public Sub asd(value As Byte)
        Write(value)
    End Sub

    ''' <summary>
    ''' A double without marker.
    ''' </summary>
    Public Sub asd(value As Double)
        WriteBigEndian(BitConverter.GetBytes(value))
    End Sub

    ''' <summary>
    ''' AMF0 string: marker 2 with a 16-bit length, or marker 12 with a 32-bit length.
    ''' </summary>
    Public Sub asd(value As String)
        Dim bytes = Encoding.UTF8.GetBytes(If(value, String.Empty))
        If bytes.Length > UShort.MaxValue Then
            Write(CByte(12))
            WriteBigEndian(BitConverter.GetBytes(bytes.Length))
        Else
            Write(CByte(2))
            WriteBigEndian(BitConverter.GetBytes(CUShort(bytes.Length)))
        End If
        Write(bytes)
    End Sub

    ''' <summary>
    ''' AMF3 array after its marker: dense part only.
    ''' </summary>
    Public Sub asd(value As Array)
        asd(CType(value, IList))
    End Sub

    Public Sub asd(value As IList)
        WriteU29((value.Count << 1) Or 1)
        WriteUtf8(String.Empty)
        For Each item In value
            asf(item)
        Next
    End Sub

    ''' <summary>
    ''' AMF3 byte array with its marker 12.
    ''' </summary>
    Public Sub asd(value As FluorineFx.AMF3.ByteArray)
        Dim bytes = value.cgk().ToArray()
        Write(CByte(12))
        WriteU29((bytes.Length << 1) Or 1)
        Write(bytes)
    End Sub

    ''' <summary>
    ''' AMF0 strict array (marker 10); its items are written in the given encoding.
    ''' </summary>
    Public Sub asd(encoding As FluorineFx.ObjectEncoding, value As Array)
        Write(CByte(10))
        WriteBigEndian(BitConverter.GetBytes(value.Length))
        For Each item In value
            WriteData(encoding, item)
        Next
    End Sub

    ''' <summary>
    ''' AMF0 ECMA array (marker 8); its values are written in the given encoding.
    ''' </summary>
    Public Sub asd(encoding As FluorineFx.ObjectEncoding, value As IDictionary)
        Write(CByte(8))
        WriteBigEndian(BitConverter.GetBytes(value.Count))
        For Each entry As DictionaryEntry In value
            ase(entry.Key.ToString())
            WriteData(encoding, entry.Value)
        Next
        ase(String.Empty)
        Write(CByte(9))
    End Sub

    ''' <summary>
    ''' AMF0 null.
    ''' </summary>
    Public Sub ase()
        Write(CByte(5))
    End Sub

    ''' <summary>
    ''' Text with a 16-bit length, without marker.
    ''' </summary>
    Public Sub ase(value As String)
        Dim bytes = Encoding.UTF8.GetBytes(If(value, String.Empty))
        WriteBigEndian(BitConverter.GetBytes(CUShort(bytes.Length)))
        Write(bytes)
    End Sub

    ''' <summary>
    ''' AMF3 double with its marker 5.
    ''' </summary>
    Public Sub ase(value As Double)
        Write(CByte(5))
        asd(value)
    End Sub

    ''' <summary>
    ''' AMF3 false (marker 2) or true (marker 3).
    ''' </summary>
    Public Sub asf(value As Boolean)
        Write(If(value, CByte(3), CByte(2)))
    End Sub

    ''' <summary>
    ''' Any value in AMF3, with its marker.
    ''' </summary>
    Public Sub asf(value As Object)
        If value Is Nothing Then
            Write(CByte(1))
        ElseIf TypeOf value Is String Then
            asi(CStr(value))
        Else
            FindWriter(amf3Writers, amf3Fallback, value).SetValue(Me, value)
        End If
    End Sub

    ''' <summary>
    ''' AMF3 object after its marker: inline dynamic traits named after an ASObject's type, no
    ''' sealed members, then a dictionary's entries as dynamic members.
    ''' </summary>
    Public Sub asg(value As Object)
        Dim typed = TryCast(value, FluorineFx.ASObject)
        WriteU29(&HB)
        WriteUtf8(If(typed Is Nothing, Nothing, typed.TypeName))
        Dim members = TryCast(value, IDictionary)
        If members IsNot Nothing Then
            For Each entry As DictionaryEntry In members
                WriteUtf8(entry.Key.ToString())
                asf(entry.Value)
            Next
        End If
        WriteUtf8(String.Empty)
    End Sub

    ''' <summary>
    ''' AMF3 integer (marker 4), or a double where it does not fit in 29 bits.
    ''' </summary>
    Public Sub ash(value As Integer)
        If value >= -&H10000000 AndAlso value <= &HFFFFFFF Then
            Write(CByte(4))
            WriteU29(value)
        Else
            ase(CDbl(value))
        End If
    End Sub

    ''' <summary>
    ''' AMF3 string with its marker 6.
    ''' </summary>
    Public Sub asi(value As String)
        Write(CByte(6))
        WriteUtf8(value)
    End Sub

    ''' <summary>
    ''' True: lists go out as AMF3 arrays.
    ''' </summary>
    Public Function eca() As Boolean
        Return True
    End Function
End Class
