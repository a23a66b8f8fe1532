' Stand-in for the program's image resources, which are not part of this source: each image is a
' blank placeholder of a fitting size. edi is a resource of text, the channels' time zone.
Module ImageResources

    ''' <summary>
    ''' The channels' own time zone, Central European Time, as TimeZoneInfo.ToSerializedString
    ''' writes it.
    ''' </summary>
    Public ReadOnly edi As String = "Central European Time;60;(UTC+01:00) Paris;Central European Standard Time;Central European Summer Time;[01:01:0001;12:31:9999;60;[0;02:00:00;3;5;0;];[0;03:00:00;10;5;0;];];"

    Private Function Blank(width As Integer, height As Integer) As Bitmap
        Return New Bitmap(width, height)
    End Function

    Public Function GetBarImage() As Image
        Return Blank(4, 32)
    End Function

    Public Function GetBuiltInBadge() As Image
        Return Blank(16, 16)
    End Function

    Public Function HelpIcon() As Image
        Return Blank(16, 16)
    End Function

    Public Function ShortcutIcon() As Image
        Return Blank(16, 16)
    End Function

    Public Function ScrollUp() As Image
        Return Blank(16, 16)
    End Function

    Public Function ScrollUpActive() As Image
        Return Blank(16, 16)
    End Function

    Public Function ScrollUpHover() As Image
        Return Blank(16, 16)
    End Function

    Public Function ScrollDown() As Image
        Return Blank(16, 16)
    End Function

    Public Function ScrollDownActive() As Image
        Return Blank(16, 16)
    End Function

    Public Function ScrollDownHover() As Image
        Return Blank(16, 16)
    End Function

    Public Function WarningIcon() As Image
        Return Blank(16, 16)
    End Function

    ''' <summary>
    ''' The collapsed arrow of an ArrowButton.
    ''' </summary>
    Public Function edj() As Image
        Return Blank(16, 16)
    End Function

    ''' <summary>
    ''' The expanded arrow of an ArrowButton.
    ''' </summary>
    Public Function edv() As Image
        Return Blank(16, 16)
    End Function

    ''' <summary>
    ''' The background tile of the textured panels.
    ''' </summary>
    Public Function edk() As Image
        Return Blank(8, 8)
    End Function

    Public Function eee() As Image
        Return Blank(24, 24)
    End Function

    Public Function eeu() As Image
        Return Blank(16, 16)
    End Function

    ''' <summary>
    ''' The icon of the on-screen caption.
    ''' </summary>
    Public Function eev() As Image
        Return Blank(32, 32)
    End Function

End Module
