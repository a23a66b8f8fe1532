Imports System.IO
Imports System.Text

''' <summary>
''' Reads AMF packets. Each value is read by the resolver its marker has in the table of its
''' encoding; the markers with no resolver are read here. Objects come back as ASObject, arrays as
''' Object(). Numbers are big-endian.
''' </summary>
Friend Class AmfReader
    Inherits BinaryReader

    Private Shared ReadOnly amf0Readers(17) As IObjectResolver
    Private Shared ReadOnly amf3Readers(12) As IObjectResolver
    Private Shared ReadOnly Epoch As New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)

    Private ReadOnly amf0References As New List(Of Object)
    Private ReadOnly amf3Strings As New List(Of String)
    Private ReadOnly amf3Objects As New List(Of Object)
    ''' <summary>
    ''' Class name, dynamic, sealed member names.
    ''' </summary>
    Private ReadOnly amf3Traits As New List(Of Tuple(Of String, Boolean, String()))

    Shared Sub New()
        amf0Readers(0) = New DoubleDeserializer()
        amf0Readers(2) = New StringDeserializer()
        amf0Readers(3) = New ObjectDeserializer()
        amf0Readers(5) = New NullDeserializer()
        amf0Readers(6) = New NullReader()
        amf0Readers(7) = New Int32Deserializer()
        amf0Readers(8) = New ObjectValueDeserializer()
        amf0Readers(10) = New ElementDeserializer()

        amf3Readers(0) = New UndefinedAmfReader()
        amf3Readers(1) = New NullAmfReader()
        amf3Readers(4) = New ValueReader()
        amf3Readers(5) = New DoubleReader()
        amf3Readers(6) = New ReferenceValueReader()
        amf3Readers(8) = New ExtendedValueReader()
        amf3Readers(9) = New ArrayValueReader()
        amf3Readers(10) = New ObjectAmfReader()
        amf3Readers(12) = New ChannelValueReader()
    End Sub

    Public Sub New(input As Stream)
        MyBase.New(input)
    End Sub

    ''' <summary>
    ''' Reads the packet. Header values are read past; reference tables start anew for each header
    ''' and body.
    ''' </summary>
    Public Function ReadMessage() As AmfMessage
        Dim message As New AmfMessage(ReadUInt16())
        For i = 1 To ReadUInt16()
            ReadString()
            ReadByte()
            ReadInt32()
            ClearReferences()
            ReadAmf0Data()
        Next
        For i = 1 To ReadUInt16()
            Dim target = ReadString()
            Dim response = ReadString()
            ReadInt32()
            ClearReferences()
            message.AddBody(New AmfBody(target, response, ReadAmf0Data()))
        Next
        Return message
    End Function

    Private Sub ClearReferences()
        amf0References.Clear()
        amf3Strings.Clear()
        amf3Objects.Clear()
        amf3Traits.Clear()
    End Sub

    Private Function ReadBigEndian(count As Integer) As Byte()
        Dim bytes = ReadBytes(count)
        If bytes.Length < count Then Throw New EndOfStreamException()
        If BitConverter.IsLittleEndian Then Array.Reverse(bytes)
        Return bytes
    End Function

    Private Function ReadUtf8(length As Integer) As String
        Return Encoding.UTF8.GetString(ReadBytes(length))
    End Function

    Public Overrides Function ReadUInt16() As UShort
        Return BitConverter.ToUInt16(ReadBigEndian(2), 0)
    End Function

    Public Overrides Function ReadInt32() As Integer
        Return BitConverter.ToInt32(ReadBigEndian(4), 0)
    End Function

    Public Overrides Function ReadDouble() As Double
        Return BitConverter.ToDouble(ReadBigEndian(8), 0)
    End Function

    ''' <summary>
    ''' Text with a 16-bit length (AMF0 string).
    ''' </summary>
    Public Overrides Function ReadString() As String
        Return ReadUtf8(ReadUInt16())
    End Function

    Private Function ReadAmf0Data() As Object
        Return ReadAmf0Data(ReadByte())
    End Function

    Private Function ReadAmf0Data(marker As Byte) As Object
        Select Case marker
            Case 1
                Return ReadByte() <> 0
            Case 11
                Dim value = Epoch.AddMilliseconds(ReadDouble())
                ReadBytes(2)
                Return value
            Case 12, 15
                Return ReadUtf8(ReadInt32())
            Case 16
                Return ReadMembers(New FluorineFx.ASObject(ReadString()))
            Case 17
                Return ReadAmf3Data()
        End Select
        If marker >= amf0Readers.Length OrElse amf0Readers(marker) Is Nothing Then Throw New InvalidDataException()
        Return amf0Readers(marker).Resolve(Me)
    End Function

    ''' <summary>
    ''' An AMF0 object's members, up to the empty name and end marker 9.
    ''' </summary>
    Private Function ReadMembers(result As FluorineFx.ASObject) As FluorineFx.ASObject
        amf0References.Add(result)
        Do
            Dim key = ReadString()
            Dim marker = ReadByte()
            If marker = 9 Then Return result
            result(key) = ReadAmf0Data(marker)
        Loop
    End Function

    ''' <summary>
    ''' The AMF0 object (or array) registered under index.
    ''' </summary>
    Public Function GetReference(index As Integer) As Object
        Return amf0References(index)
    End Function

    ''' <summary>
    ''' AMF0 anonymous object (marker 3).
    ''' </summary>
    Public Function ReadObject() As Object
        Return ReadMembers(New FluorineFx.ASObject())
    End Function

    ''' <summary>
    ''' AMF0 ECMA array (marker 8), as an ASObject.
    ''' </summary>
    Public Function ReadValue() As Object
        ReadInt32()
        Return ReadMembers(New FluorineFx.ASObject())
    End Function

    ''' <summary>
    ''' AMF0 strict array (marker 10).
    ''' </summary>
    Public Function ReadElement() As Object
        Dim items(ReadInt32() - 1) As Object
        amf0References.Add(items)
        For i = 0 To items.Length - 1
            items(i) = ReadAmf0Data()
        Next
        Return items
    End Function

    Private Function ReadAmf3Data() As Object
        Dim marker = ReadByte()
        Select Case marker
            Case 2
                Return False
            Case 3
                Return True
            Case 7, 11
                ' XML and XML document, as text.
                Dim header = ReadU29()
                If (header And 1) = 0 Then Return amf3Objects(header >> 1)
                Dim text = ReadUtf8(header >> 1)
                amf3Objects.Add(text)
                Return text
        End Select
        If marker >= amf3Readers.Length OrElse amf3Readers(marker) Is Nothing Then Throw New InvalidDataException()
        Return amf3Readers(marker).Resolve(Me)
    End Function

    ''' <summary>
    ''' The AMF3 29-bit variable-length integer, unsigned.
    ''' </summary>
    Private Function ReadU29() As Integer
        Dim value = 0
        For i = 1 To 3
            Dim b = ReadByte()
            If b < &H80 Then Return (value << 7) Or b
            value = (value << 7) Or (b And &H7F)
        Next
        Return (value << 8) Or ReadByte()
    End Function

    ''' <summary>
    ''' AMF3 text without marker, inline or by reference.
    ''' </summary>
    Private Function ReadAmf3String() As String
        Dim header = ReadU29()
        If (header And 1) = 0 Then Return amf3Strings(header >> 1)
        Dim text = ReadUtf8(header >> 1)
        If text.Length > 0 Then amf3Strings.Add(text)
        Return text
    End Function

    ''' <summary>
    ''' AMF3 integer (marker 4), signed 29 bits.
    ''' </summary>
    Public Function ebb() As Object
        Dim value = ReadU29()
        If value >= &H10000000 Then value -= &H20000000
        Return value
    End Function

    ''' <summary>
    ''' AMF3 date (marker 8).
    ''' </summary>
    Public Function ebj() As Object
        Dim header = ReadU29()
        If (header And 1) = 0 Then Return amf3Objects(header >> 1)
        Dim value As Object = Epoch.AddMilliseconds(ReadDouble())
        amf3Objects.Add(value)
        Return value
    End Function

    ''' <summary>
    ''' AMF3 array (marker 9): Object() when it has no named part, otherwise an ASObject holding
    ''' the named members and the dense items under their indexes.
    ''' </summary>
    Public Function arj() As Object
        Dim header = ReadU29()
        If (header And 1) = 0 Then Return amf3Objects(header >> 1)
        Dim count = header >> 1
        Dim key = ReadAmf3String()
        If key.Length = 0 Then
            Dim items(count - 1) As Object
            amf3Objects.Add(items)
            For i = 0 To count - 1
                items(i) = ReadAmf3Data()
            Next
            Return items
        End If
        Dim map As New FluorineFx.ASObject()
        amf3Objects.Add(map)
        Do While key.Length > 0
            map(key) = ReadAmf3Data()
            key = ReadAmf3String()
        Loop
        For i = 0 To count - 1
            map(i.ToString(Globalization.CultureInfo.InvariantCulture)) = ReadAmf3Data()
        Next
        Return map
    End Function

    ''' <summary>
    ''' AMF3 string (marker 6).
    ''' </summary>
    Public Function ebh() As Object
        Return ReadAmf3String()
    End Function

    ''' <summary>
    ''' AMF3 byte array (marker 12).
    ''' </summary>
    Public Function ebc() As Object
        Dim header = ReadU29()
        If (header And 1) = 0 Then Return amf3Objects(header >> 1)
        Dim value As New FluorineFx.AMF3.ByteArray(ReadBytes(header >> 1))
        amf3Objects.Add(value)
        Return value
    End Function

    ''' <summary>
    ''' AMF3 object (marker 10), typed or anonymous, with sealed and dynamic members. Externalizable
    ''' objects are not read.
    ''' </summary>
    Public Function ebi() As Object
        Dim header = ReadU29()
        If (header And 1) = 0 Then Return amf3Objects(header >> 1)
        Dim traits As Tuple(Of String, Boolean, String())
        If (header And 2) = 0 Then
            traits = amf3Traits(header >> 2)
        Else
            If (header And 4) <> 0 Then Throw New NotSupportedException()
            Dim typeName = ReadAmf3String()
            Dim names((header >> 4) - 1) As String
            For i = 0 To names.Length - 1
                names(i) = ReadAmf3String()
            Next
            traits = Tuple.Create(typeName, (header And 8) <> 0, names)
            amf3Traits.Add(traits)
        End If
        Dim result As New FluorineFx.ASObject(traits.Item1)
        amf3Objects.Add(result)
        For Each name In traits.Item3
            result(name) = ReadAmf3Data()
        Next
        If traits.Item2 Then
            Dim key = ReadAmf3String()
            Do While key.Length > 0
                result(key) = ReadAmf3Data()
                key = ReadAmf3String()
            Loop
        End If
        Return result
    End Function
End Class
