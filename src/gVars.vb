''' <summary>
''' Addresses of the settings the program loads at its start (frmLoadSettingsFromAPI).
''' </summary>
Public Module gVars

    Public MainApplicationSettingsURL As String

    Public MediaPlaybackSettingsURL As String

End Module
