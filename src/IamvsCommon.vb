' Holds interop structures laid out for native calls. ValueUnion overlays three fields at one
' address, so writing one changes what the others read, and UnionWrapper pairs it with an integer
' tag. ZoneAttributes is a sequential Unicode struct with fixed inline string buffers, passed by
' reference to the IInternetZoneManager zone attribute methods.
Imports System.Runtime.InteropServices

Public Structure MemoryBlockInfo
    Public Kind As Integer
    Public Handle As IntPtr
    Public Width As Integer
    Public Height As Integer
    Public Data As IntPtr
End Structure

Public Structure UnionWrapper
    Public Tag As Integer
    Public Value As ValueUnion
End Structure

<StructLayout(LayoutKind.Explicit)>
Public Structure ValueUnion
    ''' <summary>
    ''' Every field starts at offset 0, so the union is as large as its largest member.
    ''' </summary>
    <FieldOffset(0)> _
    Public IntValue As Integer
    <FieldOffset(0)> _
    Public PointerValue As IntPtr
    <FieldOffset(0)> _
    Public TimeValue As System.Runtime.InteropServices.ComTypes.FILETIME
End Structure

<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
Public Structure ZoneAttributes
    Public Flags As UInteger
    ''' <summary>
    ''' ByValTStr embeds a fixed buffer of 260 characters inline, so the native size of the struct
    ''' is the same whatever string is assigned.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
    Public Name As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=200)> _
    Public Url As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
    Public Label As String
    Public Timeout As UInteger
    Public Retries As UInteger
    Public Mode As UInteger
    Public Options As UInteger
End Structure
