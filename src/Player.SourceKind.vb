Partial Public NotInheritable Class Player

    ''' <summary>
    ''' The three kinds of player, under the names each part of the program uses.
    ''' </summary>
    Public Enum SourceKind
        DefaultPlayer = 0
        InstalledPlayer = 1
        ManualPlayer = 2
        Internal = DefaultPlayer
        SystemDefault = InstalledPlayer
        Custom = ManualPlayer
        AdobeHDS = DefaultPlayer
        MpegDash = InstalledPlayer
    End Enum

End Class
