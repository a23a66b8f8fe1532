''' <summary>
''' The kinds of stream the MediaInfo library reports (its MediaInfo_stream_C values).
''' </summary>
Public Enum StreamKind As Integer
    General = 0
    Video = 1
    Audio = 2
    Text = 3
End Enum
