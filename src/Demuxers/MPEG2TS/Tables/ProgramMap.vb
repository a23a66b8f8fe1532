' Parses MPEG-2 program map sections from a byte buffer. ProgramMapTable reads the PCR PID and
' program info length after the base header, collects program-level descriptors, then builds one
' ProgramMap per elementary-stream entry, stepping ahead by each entry's reported length. Each
' ProgramMap reads its five-byte header, copies those bytes plus its descriptor bytes, and parses
' the descriptors as RawDataDescriptor instances.
Imports System.Runtime.CompilerServices
Imports System.Threading

Namespace Demuxers.MPEG2TS.Tables
    Public NotInheritable Class ProgramMap
        Private _data As Byte()

        ' Type of stream
        Private _streamType As StreamType

        ' PID of the elementary stream
        Private _pid As UShort

        ' Informations
        Private _descriptors As IList(Of TsDescriptor)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Reads the stream type (1 byte), the PID (low 13 bits of 2 bytes) and the ES info length
        ''' (low 12 bits of 2 bytes). Interlocked.Increment(i) - 1 yields the old index, so each
        ''' read takes data(i) and then advances i.
        ''' </summary>
        Public Sub New(data As Byte(), start As Integer)
            Dim i As Integer = start
            SetStreamType(CType(data(Interlocked.Increment(i) - 1), StreamType))
            SetPid(CType(((CType(data(Interlocked.Increment(i) - 1), UShort) << 8) Or (CType(data(Interlocked.Increment(i) - 1), UShort))) And &H1FFF, UShort))
            Dim infoLength As Integer = ((CType(data(Interlocked.Increment(i) - 1), UShort) << 8) Or (CType(data(Interlocked.Increment(i) - 1), UShort))) And &HFFF
            ' Clamps the declared info length to the bytes remaining after the header, so the copy
            ' below stays inside the buffer.
            infoLength = Math.Min(infoLength, data.Length - i)

            ' Holds the five header bytes plus the info bytes. For example, start 10 and info
            ' length 6 give 11 bytes copied from offset 10, because i - 5 points back at start.
            _data = New Byte(5 + infoLength - 1) {}

            Buffer.BlockCopy(data, i - 5, _data, 0, _data.Length)

            SetDescriptors(New List(Of TsDescriptor)())
            Dim e As Integer = i + infoLength

            ' A descriptor is taken only if its tag and length bytes, and the body size read from
            ' data(i + 1), all fit before e. Otherwise parsing stops there.
            While i + 2 <= e AndAlso i + 2 + data(i + 1) <= e
                Dim desc As New RawDataDescriptor(data, i)
                GetDescriptors().Add(desc)
                i += desc.GetLength()
            End While
        End Sub

        Public Function GetSectionData() As Byte()
            Return _data
        End Function

        ''' <summary>
        ''' Sums the parsed descriptors instead of using the declared info length, so the table
        ''' resumes right after the last descriptor that was actually parsed.
        ''' </summary>
        Public Function GetEntryLength() As Integer
            Return 5 + GetDescriptors().Sum(Function(c) c.GetLength())
        End Function

        Public Function GetStreamType() As StreamType
            Return _streamType
        End Function

        Public Sub SetStreamType(value As StreamType)
            _streamType = value
        End Sub

        Public Function GetPid() As UShort
            Return _pid
        End Function

        Public Sub SetPid(value As UShort)
            _pid = value
        End Sub

        Public Function GetDescriptors() As IList(Of TsDescriptor)
            Return _descriptors
        End Function

        Public Sub SetDescriptors(value As IList(Of TsDescriptor))
            _descriptors = value
        End Sub
    End Class

    Public NotInheritable Class ProgramMapTable
        Inherits RecordCollectionBase(Of ProgramMap)

        ' PID that contains the program clock 
        Private _programClockPid As UShort

        ' Length of the program info
        Private _programInfoLength As UShort

        ' Informations
        Private _descriptors As IList(Of TsDescriptor)

        Public Sub New()

        End Sub

        Public Sub New(data As Byte(), start As Integer, section As Integer)

            ' The reads below continue from _position as the base constructor leaves it.
            MyBase.New(data, start, section)


            ' Program Clock Pid (13bits)
            _programClockPid = CType((CType(data(Interlocked.Increment(_position) - 1), UShort) << 8) Or (CType(data(Interlocked.Increment(_position) - 1), UShort)), UShort)

            ' Program Info Length (12bits)
            _programInfoLength = CType((CType(data(Interlocked.Increment(_position) - 1), UShort) << 8) Or (CType(data(Interlocked.Increment(_position) - 1), UShort)), UShort)

            SetProgramDescriptors(New List(Of TsDescriptor)())
            ' Program descriptors end at the info length or at the buffer end, whichever comes
            ' first.
            Dim e As Integer = Math.Min(_position + GetProgramInfoLength(), data.Length)
            While _position + 2 <= e AndAlso _position + 2 + data(_position + 1) <= e
                Dim desc As New RawDataDescriptor(data, _position)
                GetProgramDescriptors().Add(desc)
                _position += desc.GetLength()
            End While
            ' Entries stop four bytes before the section end, where the section's CRC_32 sits. The
            ' limit is taken from both the header's section length and the section argument, and
            ' at least five bytes must remain for an entry header.
            While _position < _sectionStart + GetSectionLength() - 4 AndAlso _position < start + section - 4 AndAlso _position + 5 <= data.Length

                Dim pms As New ProgramMap(data, _position)
                GetItems().Add(pms)
                _position += pms.GetEntryLength()
            End While
        End Sub

        Public Function GetProgramNumber() As UShort
            Return _tableIdExtension
        End Function

        Public Sub SetProgramNumber(value As UShort)
            _tableIdExtension = value
        End Sub

        Public Function GetPcrPid() As UShort
            Return CType(_programClockPid And &H1FFF, UShort)
        End Function

        Public Sub SetPcrPid(value As UShort)
            ' Keeps the top three bits and replaces the PID. For example, &HE100 with value &H0200
            ' becomes &HE200.
            _programClockPid = CType((_programClockPid And &HE000) Or (value And &H1FFF), UShort)
        End Sub

        Public Function GetProgramInfoLength() As UShort
            Return CType(_programInfoLength And &HFFF, UShort)
        End Function

        Public Sub SetProgramInfoLength(value As UShort)
            ' Keeps the top four bits and replaces only the 12-bit length.
            _programInfoLength = CType((_programInfoLength And &HF000) Or (value And &HFFF), UShort)
        End Sub

        Public Function GetProgramDescriptors() As IList(Of TsDescriptor)
            Return _descriptors
        End Function

        Private Sub SetProgramDescriptors(value As IList(Of TsDescriptor))
            _descriptors = value
        End Sub

        Public Function HasVideoStream() As Boolean
            Return GetItems().Where(Function(p) p.GetStreamType() = StreamType.Video).Count() > 0
        End Function

        Public Function HasAudioStream() As Boolean
            Return GetItems().Where(Function(p) p.GetStreamType() = StreamType.Audio).Count() > 0
        End Function
    End Class
End Namespace
