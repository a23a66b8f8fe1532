' Declares the COM URL security zone manager interface by its IID, plus a FluorineFx enum that
' holds two AMF encoding versions. The interface derives from IUnknown, so the runtime binds each
' method by its position in the vtable. Every method keeps its native HRESULT as an Integer
' instead of raising an exception, so callers must check each result. Zone attributes and policies
' travel through the ZoneAttributes struct or raw pointers with byte counts.
Imports System.Runtime.InteropServices

''' <summary>
''' Method order here must match the native vtable exactly; reordering or inserting members would
''' invoke the wrong native function.
''' </summary>
<ComImport> _
<Guid("79eac9ef-baf9-11ce-8c82-00aa004ba90b")> _
<InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IInternetZoneManager
    ''' <summary>
    ''' With PreserveSig, a failing HRESULT arrives as a negative return value rather than an
    ''' exception.
    ''' </summary>
    <PreserveSig> _
    Function GetZoneAttributes(ByVal dwZone As UInteger, ByRef pZoneAttributes As ZoneAttributes) As Integer
    <PreserveSig> _
    Function SetZoneAttributes(ByVal dwZone As UInteger, ByRef pZoneAttributes As ZoneAttributes) As Integer
    ''' <summary>
    ''' ppPolicy receives a pointer to the policy data and pcbPolicy its size in bytes.
    ''' </summary>
    <PreserveSig> _
    Function GetZoneCustomPolicy(ByVal dwZone As UInteger, <[In]> ByRef guidKey As Guid, ByRef ppPolicy As IntPtr, ByRef pcbPolicy As UInteger, ByVal urlZoneReg As ZoneRegistry) As Integer
    <PreserveSig> _
    Function SetZoneCustomPolicy(ByVal dwZone As UInteger, <[In]> ByRef guidKey As Guid, ByVal pPolicy As IntPtr, ByVal pcbPolicy As UInteger, ByVal urlZoneReg As ZoneRegistry) As Integer
    ''' <summary>
    ''' The caller supplies the pPolicy buffer and its size in cbPolicy.
    ''' </summary>
    <PreserveSig> _
    Function GetZoneActionPolicy(ByVal dwZone As UInteger, ByVal dwAction As UInteger, ByVal pPolicy As IntPtr, ByVal cbPolicy As UInteger, ByVal urlZoneReg As ZoneRegistry) As Integer
    <PreserveSig> _
    Function SetZoneActionPolicy(ByVal dwZone As UInteger, ByVal dwAction As UInteger, ByVal pPolicy As IntPtr, ByVal cbPolicy As UInteger, ByVal urlZoneReg As ZoneRegistry) As Integer
    <PreserveSig> _
    Function PromptAction(ByVal dwAction As UInteger, ByVal hwndParent As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszUrl As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszText As String, ByVal dwPromptFlags As UInteger) As Integer
    <PreserveSig> _
    Function LogAction(ByVal dwAction As UInteger, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszUrl As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszText As String, ByVal dwLogFlags As UInteger) As Integer
    ''' <summary>
    ''' The enumerator handle and the zone count come back together; GetZoneAt takes that handle
    ''' with an index below the count, and DestroyZoneEnumerator releases the handle afterwards.
    ''' </summary>
    <PreserveSig> _
    Function CreateZoneEnumerator(ByRef pdwEnum As UInteger, ByRef pdwCount As UInteger, ByVal dwFlags As UInteger) As Integer
    <PreserveSig> _
    Function GetZoneAt(ByVal dwEnum As UInteger, ByVal dwIndex As UInteger, ByRef pdwZone As UInteger) As Integer
    <PreserveSig> _
    Function DestroyZoneEnumerator(ByVal dwEnum As UInteger) As Integer
    <PreserveSig> _
    Function CopyTemplatePoliciesToZone(ByVal dwTemplate As UInteger, ByVal dwZone As UInteger, ByVal dwReserved As UInteger) As Integer
End Interface

Namespace FluorineFx
''' <summary>
''' Only 0 and 3 are defined, so casting 1 or 2 to this enum gives a value that names no member.
''' </summary>
Public Enum ObjectEncoding As Integer
    AMF0 = 0
    AMF3 = 3
End Enum

End Namespace
