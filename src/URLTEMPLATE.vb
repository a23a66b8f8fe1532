''' <summary>
''' urlmon's security templates (urlmon.h).
''' </summary>
Public Enum URLTEMPLATE As Integer
    URLTEMPLATE_MEDHIGH = &H11500
End Enum
