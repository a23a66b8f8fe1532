''' <summary>
''' Maps a format string to another string through a Select Case over six StringTable values, and
''' returns a default value for any input that matches none of them. The nested ContainerFormat enum
''' lists the container kinds the program recognizes, with Unspecified as zero, the default;
''' ResolveContainerFormat does not use it.
''' </summary>
Public NotInheritable Class ContainerFormatMapper

    Public Function ResolveContainerFormat(ByVal format As String) As Object
        Dim result As Object
        Select Case format
            Case StringTable.aug(-352573615)
                result = StringTable.aug(-352573506)
            Case StringTable.aug(-352573601)
                result = StringTable.aug(-352573524)
            Case StringTable.aug(-352573627)
                result = StringTable.aug(-352573543)
            Case StringTable.aug(-352572256)
                result = StringTable.aug(-352573560)
            Case StringTable.aug(-352570312)
                result = StringTable.aug(-352573450)
            Case StringTable.aug(-352573517)
                result = StringTable.aug(-352573462)
            Case Else
                result = StringTable.aug(-352573487)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Represents the container formats the program recognizes.
    ''' </summary>
    Public Enum ContainerFormat As Integer
        Unspecified = 0
        MPEG4 = 1
        Matroska = 2
        AdobeFlashVideo = 3
        AdvancedSystemsFormat = 4
        WindowsMediaVideo = 5
        WebM = 6
        MPEG2TransportStream = 7
    End Enum

End Class
