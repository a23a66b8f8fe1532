''' <summary>
''' The kinds of information the MediaInfo library gives for a parameter (its MediaInfo_info_C
''' values).
''' </summary>
Public Enum InfoFormat As Integer
    Name = 0
    Text = 1
End Enum
