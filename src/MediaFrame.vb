' Parses one binary media frame from a byte array and exposes its optional fields. The first byte
' serves both as the kind and as the count of bytes that follow it in the frame. The flag byte
' after it decides which fields come next, always in the order timestamp (6 bytes), duration (6),
' offset (1), length-prefixed payload and extra block. Bytes left before the end of the frame are
' kept as a remainder. Each Set method for a field also sets or clears that field's flag bit, so
' the flag and the stored value stay in step.
Imports System.Threading

Public NotInheritable Class MediaFrame

    ''' <summary>
    ''' The kind byte read at the start of the frame.
    ''' </summary>
    Private mnkind As Byte

    ''' <summary>
    ''' Manages the state of the optional field bits.
    ''' </summary>
    Private mnflags As Byte

    ''' <summary>
    ''' The raw timestamp of this frame.
    ''' </summary>
    Private mntimestampraw() As Byte

    ''' <summary>
    ''' The raw duration of this frame.
    ''' </summary>
    Private mndurationraw() As Byte

    ''' <summary>
    ''' The offset of this frame.
    ''' </summary>
    Private mnoffset As SByte

    ''' <summary>
    ''' The payload of the frame (if any).
    ''' </summary>
    Private mnpayload() As Byte

    ''' <summary>
    ''' The extra block of the frame (if any).
    ''' </summary>
    Private mnextra As ExtraBlock

    ''' <summary>
    ''' Some leftover data.
    ''' </summary>
    Private mnremainder() As Byte

    ''' <summary>
    ''' Creates an empty MediaFrame.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parses a frame from a byte array.
    ''' </summary>
    Public Sub New(ByVal data() As Byte, Optional ByVal pos As Integer = 4)
        ' pos points at the kind byte; Interlocked.Increment(position) - 1 reads data(position)
        ' and then moves one byte on.
        Dim position As Integer = pos
        Dim size As Byte
        Dim leftover As Integer

        Dim kindValue As Byte = Kind()
        ' AssignWithRef writes the byte into kindValue and returns the same byte, so the kind and
        ' size are one value.
        Dim readValue As Byte = AssignWithRef(kindValue, data(Interlocked.Increment(position) - 1))
        SetKind(kindValue)
        size = readValue

        ' With a size of 0 the flags stay 0, so no field is read and there is no remainder.
        If size > 0 Then
            mnflags = data(Interlocked.Increment(position) - 1)

            ' The extension, sequence and checksum bits are never read from the data here, only
            ' stored in the flags.
            If HasTimestamp() Then
                mntimestampraw = New Byte(5) {}
                Buffer.BlockCopy(data, position, mntimestampraw, 0, 6)
                position += 6
            End If
            If HasDuration() Then
                mndurationraw = New Byte(5) {}
                Buffer.BlockCopy(data, position, mndurationraw, 0, 6)
                position += 6
            End If
            If HasOffset() Then
                ' XOR 128 minus 128 turns the unsigned byte into a signed one: 0xFF gives 127 -
                ' 128 = -1, and 5 gives 133 - 128 = 5.
                SetOffset(New Nullable(Of SByte)(CSByte((CInt(data(Interlocked.Increment(position) - 1)) Xor 128) - 128)))
            End If
            If HasPayload() Then
                Dim textlen As Byte = data(Interlocked.Increment(position) - 1)
                ' The check is made after the length byte is read, so the limit counts that byte
                ' as already used.
                If position > ParseLimits.dxy() Then
                    textlen = 0
                    Throw New FormatException("The segment couldn't be parsed because its text is longer than the data length specified in the header.")
                End If
                If position + textlen > ParseLimits.dxy() Then
                    ' The length is cut to what is left before the limit; e.g. with a limit of
                    ' 100, position 95 and length 10, only 5 bytes are copied.
                    textlen = CByte(ParseLimits.dxy() - position)
                End If
                ' With a length of 0 no payload is stored, so Payload returns Nothing even though
                ' its flag bit is still set.
                If textlen > 0 Then
                    Dim text(textlen - 1) As Byte
                    Buffer.BlockCopy(data, position, text, 0, textlen)
                    SetPayload(text)
                    position += textlen
                End If
            End If
            If HasExtra() Then
                SetExtra(New ExtraBlock(data, position))
                ' Moves past the extra block by the amount Extra().yy() gives.
                position += Extra().yy()
            End If

            ' The frame spans size + 1 bytes from pos; e.g. pos 4, size 20, flags and a timestamp
            ' give position 12, 8 bytes used and 13 left over.
            leftover = size + 1 - (position - pos)
            ' A negative count, where the fields ran past the frame's size, stores no remainder.
            If leftover > 0 Then
                SetRemainder(New Byte(leftover - 1) {})
                Buffer.BlockCopy(data, position, Remainder(), 0, leftover)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The kind byte of the frame.
    ''' </summary>
    Public Function Kind() As Byte
        Return mnkind
    End Function

    Private Sub SetKind(ByVal value As Byte)
        mnkind = value
    End Sub

    Public Function HasExtension() As Boolean
        Return (mnflags And 128) > 0
    End Function

    Public Sub SetHasExtension(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 128)
        Else
            ' ANDing with 127 clears only bit 128; each setter below works the same way with its
            ' own bit's complement.
            mnflags = CByte(mnflags And 127)
        End If
    End Sub

    Public Function HasSequence() As Boolean
        Return (mnflags And 64) > 0
    End Function

    Public Sub SetHasSequence(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 64)
        Else
            mnflags = CByte(mnflags And 191)
        End If
    End Sub

    Public Function HasChecksum() As Boolean
        Return (mnflags And 32) > 0
    End Function

    Public Sub SetHasChecksum(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 32)
        Else
            mnflags = CByte(mnflags And 223)
        End If
    End Sub

    Public Function HasTimestamp() As Boolean
        Return (mnflags And 16) > 0
    End Function

    Public Sub SetHasTimestamp(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 16)
        Else
            mnflags = CByte(mnflags And 239)
        End If
    End Sub

    Private Function HasDuration() As Boolean
        Return (mnflags And 8) > 0
    End Function

    Private Sub SetHasDuration(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 8)
        Else
            mnflags = CByte(mnflags And 247)
        End If
    End Sub

    Private Function HasOffset() As Boolean
        Return (mnflags And 4) > 0
    End Function

    Private Sub SetHasOffset(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 4)
        Else
            mnflags = CByte(mnflags And 251)
        End If
    End Sub

    Public Function HasPayload() As Boolean
        Return (mnflags And 2) > 0
    End Function

    Public Sub SetHasPayload(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 2)
        Else
            mnflags = CByte(mnflags And 253)
        End If
    End Sub

    Public Function HasExtra() As Boolean
        Return (mnflags And 1) > 0
    End Function

    Public Sub SetHasExtra(ByVal value As Boolean)
        If value = True Then
            mnflags = CByte(mnflags Or 1)
        Else
            mnflags = CByte(mnflags And 254)
        End If
    End Sub

    ''' <summary>
    ''' The timestamp of the frame, if present.
    ''' </summary>
    Public Function Timestamp() As TimeSpan?
        ' This depends on whether the raw bytes were parsed, not on the flag bit, since
        ' SetHasTimestamp stores no bytes.
        If mntimestampraw Is Nothing Then Return Nothing
        Return ConvertTimestamp(mntimestampraw)
    End Function

    ''' <summary>
    ''' The duration of the frame, if present.
    ''' </summary>
    Public Function Duration() As TimeSpan?
        If mndurationraw Is Nothing Then Return Nothing
        Return ConvertTimestamp(mndurationraw)
    End Function

    ''' <summary>
    ''' The offset of the frame, if present.
    ''' </summary>
    Public Function Offset() As SByte?
        ' Unlike the timestamp, the offset follows its flag bit, which SetOffset keeps in step
        ' with the value.
        If HasOffset() = False Then Return Nothing
        Return mnoffset
    End Function

    Public Sub SetOffset(ByVal value As SByte?)
        If value.HasValue Then mnoffset = value.Value
        SetHasOffset(value.HasValue)
    End Sub

    ''' <summary>
    ''' The payload of the frame, if present.
    ''' </summary>
    Public Function Payload() As Byte()
        If HasPayload() = False Then Return Nothing
        Return mnpayload
    End Function

    Public Sub SetPayload(ByVal value() As Byte)
        mnpayload = value
        SetHasPayload(value IsNot Nothing)
    End Sub

    ''' <summary>
    ''' The extra block of the frame, if present.
    ''' </summary>
    Public Function Extra() As ExtraBlock
        If HasExtra() = False Then Return Nothing
        Return mnextra
    End Function

    Public Sub SetExtra(ByVal value As ExtraBlock)
        mnextra = value
        SetHasExtra(value IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Any data leftover.
    ''' </summary>
    Public Function Remainder() As Byte()
        Return mnremainder
    End Function

    ''' <summary>
    ''' Any data leftover.
    ''' </summary>
    Public Sub SetRemainder(ByVal value() As Byte)
        mnremainder = value
    End Sub

    Private Function ConvertTimestamp(ByVal data() As Byte) As TimeSpan
        Dim d() As Long = {data(0), data(1), data(2), data(3), data(4), data(5)}

        ' The 33-bit base is bytes 0 to 3 plus the top bit of byte 4; the 9-bit extension is the
        ' low bit of byte 4 plus byte 5, and bits 1 to 6 of byte 4 are ignored.
        Dim rateoftimebase As Long = d(0) << 25 Or d(1) << 17 Or d(2) << 9 Or d(3) << 1 Or (d(4) And 128L) >> 7
        Dim rateoftimestamp As Long = (d(4) And 1L) << 8 Or d(5)

        ' Scales the base to 100-nanosecond ticks; e.g. 90000 * 1111111 \ 10000 = 9,999,999 ticks,
        ' just under one second.
        Dim v As Long = rateoftimebase * 1111111L \ 10000L
        ' The extension adds a few ticks at most; e.g. 270 * 10 \ 27 \ 10 = 10 ticks.
        Dim w As Long = rateoftimestamp * 10L \ 27L \ 10L
        Dim x As Long = v + w

        Return New TimeSpan(x)
    End Function

    Private Shared Function AssignWithRef(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function
End Class
