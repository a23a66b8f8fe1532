Imports System.IO.Compression

''' <summary>
''' Wraps DeflateStream to produce and consume zlib framing: on compression it writes a two-byte
''' header at construction, keeps a running Adler-32 over the uncompressed bytes written, and on
''' disposal appends that checksum big-endian after the compressed data. On decompression it only
''' skips the two header bytes before the first read. The base stream is always built with leaveOpen
''' True so the inner stream is still writable for the trailer, and this class closes it itself
''' according to keepOpen.
''' </summary>
Friend NotInheritable Class ZlibStream
    Inherits DeflateStream

    Private headerRead As Boolean = False
    ' The adler32 value of the uncompressed data
    Private adler32 As UInt32

    ''' <summary>
    ''' Decides in Dispose whether a trailer is written.
    ''' </summary>
    Private ReadOnly mode As CompressionMode

    Private ReadOnly leaveOpen As Boolean
    ' The stream you want to read+write to
    Private innerStream As IO.Stream

    Public Sub New(stream As IO.Stream, streamMode As IO.Compression.CompressionMode)
        Me.New(stream, streamMode, False)
    End Sub

    Public Sub New(stream As IO.Stream, streamMode As IO.Compression.CompressionMode, keepOpen As Boolean)
        ' The base never closes the inner stream; Dispose below applies keepOpen after the trailer
        ' is written.
        MyBase.New(stream, streamMode, True)
        innerStream = stream
        leaveOpen = keepOpen
        mode = streamMode

        If streamMode = CompressionMode.Compress Then
            ' The header goes out before any compressed output, and the checksum starts at 1, the
            ' Adler-32 initial value.
            Dim header As Byte() = {&H58, &H85}
            innerStream.Write(header, 0, header.Length)
            adler32 = 1
        End If
    End Sub

    Public Overrides Function Read(buffer As Byte(), offset As Integer, count As Integer) As Integer
        ' On the first Read only, two bytes are consumed so the base decoder starts at the
        ' compressed data; their values, and any trailer, are not examined.
        If Me.headerRead = False Then
            innerStream.ReadByte()
            innerStream.ReadByte()
            headerRead = True
        End If

        Return MyBase.Read(buffer, offset, count)
    End Function

    Public Overrides Function BeginWrite(buffer As Byte(), offset As Integer, count As Integer, callback As AsyncCallback, state As Object) As IAsyncResult
        Dim iResult As IAsyncResult = MyBase.BeginWrite(buffer, offset, count, callback, state)
        ' The checksum covers the uncompressed input passed in, not the compressed bytes the base
        ' emits.
        adler32 = ComputeAdler32(adler32, buffer, offset, count)

        Return iResult
    End Function

    Public Overrides Sub Write(buffer As Byte(), offset As Integer, count As Integer)
        MyBase.Write(buffer, offset, count)
        adler32 = ComputeAdler32(adler32, buffer, offset, count)
    End Sub


    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Disposing the base first flushes the remaining compressed bytes into innerStream, so the
        ' trailer lands after them; in the other order it would sit inside the compressed data.
        MyBase.Dispose(disposing)
        If disposing Then
            If mode = CompressionMode.Compress Then
                If Me.innerStream IsNot Nothing Then
                    Dim trailer As Byte() = BitConverter.GetBytes(adler32)
                    ' GetBytes follows machine byte order, so on little-endian systems 0x00620062
                    ' becomes 62 00 62 00 and is reversed to 00 62 00 62.
                    If BitConverter.IsLittleEndian Then Array.Reverse(trailer)
                    Me.innerStream.Write(trailer, 0, 4)
                    If Not leaveOpen Then
                        innerStream.Close()
                    End If
                    ' Clearing the reference makes a second Dispose skip both branches.
                    innerStream = Nothing
                End If
            ElseIf Me.innerStream IsNot Nothing Then
                If Not leaveOpen Then
                    innerStream.Close()
                End If
                innerStream = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits the running value into low half s1 and high half s2. For the single byte "a" (97)
    ''' starting from 1: s1 = 98, s2 = 98, result 0x00620062. A Nothing buffer returns 1, dropping
    ''' the running value.
    ''' </summary>
    Private Shared Function ComputeAdler32(adler As UInt32, buffer As Byte(), offset As Integer, count As Integer) As UInt32
        If buffer Is Nothing Then
            Return 1
        End If
        Dim s1 As UInteger = CUInt(adler And 65535)
        Dim s2 As UInteger = CUInt((adler >> 16) And 65535)
        ' Each read increments offset before indexing: Increment returns the new offset, and
        ' offset - 1, evaluated after it, is smaller, so Max is the new offset. Starting one below
        ' makes the first byte read buffer(offset).
        offset -= 1
        While count > 0
            ' At most 5552 bytes are summed between reductions, which keeps s2 within UInt32; with
            ' integer overflow checks on, larger blocks could throw.
            Dim blockLength As Integer = If(count < 5552, count, 5552)
            count -= blockLength
            ' Handles 16 bytes per pass.
            While blockLength >= 16
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                s2 += s1
                blockLength -= 16
            End While
            ' The leftover 1 to 15 bytes; the loop tests after each byte, so it runs exactly
            ' blockLength times.
            If blockLength <> 0 Then
                Do
                    s1 += buffer(Math.Max(Threading.Interlocked.Increment(offset), offset - 1))
                    s2 += s1
                Loop While Threading.Interlocked.Decrement(blockLength) <> 0
            End If
            ' Both sums are reduced modulo 65521 after every block.
            s1 = s1 Mod 65521
            s2 = s2 Mod 65521
        End While
        ' Packs s2 into the high 16 bits and s1 into the low 16 bits.
        Return (CUInt(s2) << 16) Or CUInt(s1)
    End Function
End Class
