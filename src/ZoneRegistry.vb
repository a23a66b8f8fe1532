''' <summary>
''' urlmon's URLZONEREG: which registry hive a zone policy is read from or written to.
''' </summary>
Public Enum ZoneRegistry As Integer
    URLZONEREG_DEFAULT = 0
    URLZONEREG_HKLM = 1
    URLZONEREG_HKCU = 2
End Enum
