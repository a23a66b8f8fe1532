Namespace Demuxers.MPEG2TS
    ''' <summary>
    ''' Tag byte of a transport-stream descriptor (ISO/IEC 13818-1).
    ''' </summary>
    Public Enum DescriptorTag As Byte
        ISO639Language = &HA
    End Enum
End Namespace
