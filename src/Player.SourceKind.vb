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

    ' The names the download code uses for the members above.

    Protected Friend Function Executable() As String
        Return GetLocation()
    End Function

    Protected Friend Function GetCommandLine() As String
        Return GetDescriptor()
    End Function

    Protected Friend Function GetTitle() As String
        Return If(GetBaseName(), GetDisplayName())
    End Function

    Protected Friend Function GetFullDumpCommandLine(w As Boolean, s As String) As String
        Return BuildArguments(w, s)
    End Function

End Class
