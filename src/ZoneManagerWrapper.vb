''' <summary>
''' Creates a COM zone manager from a StringTable CLSID when constructed and releases it in Dispose,
''' which clears the field so repeat calls do nothing. CopyPolicies returns 0 on a zero result and
''' throws a plain Exception otherwise; calling it after Dispose fails because the field is Nothing.
''' </summary>
Public NotInheritable Class ZoneManagerWrapper
    Implements IDisposable

    Private zoneManager As Captvty.IInternetZoneManager

    Public Sub New()
        zoneManager = DirectCast(Activator.CreateInstance(Type.GetTypeFromCLSID(New Guid(StringTable.aug(-352579937)))), Captvty.IInternetZoneManager)
    End Sub

    Public Function CopyPolicies(ByVal template As URLTEMPLATE, ByVal zone As ZONEID) As Integer
        If zoneManager.CopyTemplatePoliciesToZone(CUInt(template), CUInt(zone), 0UI) = 0 Then
            Return 0
        Else
            Throw New Exception()
        End If
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If zoneManager IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(zoneManager)
            zoneManager = Nothing
        End If
        GC.SuppressFinalize(Me)
    End Sub

End Class
