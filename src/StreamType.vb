''' <summary>
''' Elementary stream types of a program map entry (ISO/IEC 13818-1). Video and H264Video, Audio
''' and AacAudio are one value under two names.
''' </summary>
Public Enum StreamType As Byte
    Audio = &HF
    Video = &H1B
    AacAudio = Audio
    H264Video = Video
End Enum
