Imports System.Runtime.InteropServices

''' <summary>
''' What the system offers to scheduled recordings.
''' </summary>
Friend NotInheritable Class RecordingState

    Private Shared ReadOnly GUID_SLEEP_SUBGROUP As New Guid("238c9fa8-0aad-41ed-83f4-97be242c8f20")
    Private Shared ReadOnly GUID_ALLOW_RTC_WAKE As New Guid("bd3b718a-0680-4d9d-8ab2-e1d2b4ac806d")

    <DllImport("powrprof.dll")>
    Private Shared Function PowerGetActiveScheme(userRootPowerKey As IntPtr, ByRef activePolicyGuid As IntPtr) As UInteger
    End Function

    <DllImport("powrprof.dll")>
    Private Shared Function PowerReadACValueIndex(rootPowerKey As IntPtr, ByRef schemeGuid As Guid, ByRef subGroupOfPowerSettingsGuid As Guid, ByRef powerSettingGuid As Guid, ByRef acValueIndex As UInteger) As UInteger
    End Function

    <DllImport("kernel32.dll")>
    Private Shared Function LocalFree(hMem As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' True when the active power plan lets wake timers bring the computer out of sleep; always
    ''' False off Windows.
    ''' </summary>
    Public Shared Function bkc() As Boolean
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return False
        Dim scheme As IntPtr = IntPtr.Zero
        If PowerGetActiveScheme(IntPtr.Zero, scheme) <> 0 Then Return False
        Try
            Dim schemeGuid As Guid = Marshal.PtrToStructure(Of Guid)(scheme)
            Dim value As UInteger
            If PowerReadACValueIndex(IntPtr.Zero, schemeGuid, GUID_SLEEP_SUBGROUP, GUID_ALLOW_RTC_WAKE, value) <> 0 Then Return False
            Return value <> 0
        Finally
            LocalFree(scheme)
        End Try
    End Function

End Class
