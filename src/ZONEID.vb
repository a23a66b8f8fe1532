''' <summary>
''' urlmon's security zones (urlmon.h).
''' </summary>
Public Enum ZONEID As Integer
    URLZONE_INTERNET = 3
End Enum
