' Extends the standard ListView so that, as soon as its native window is created, it gets a visual
' theme on Windows NT platforms and has double buffering enabled. It also declares interop layouts
' for notification headers, empty-list markup notifications and scroll information, matching their
' Win32 counterparts.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class ListViewBase
    Inherits ListView

    Public Structure NMHDR
        Dim hwndFrom As IntPtr
        Dim idFrom As IntPtr
        Dim code As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure NMLVEMPTYMARKUP
        Dim hdr As NMHDR
        Dim dwFlags As UInteger
        Dim szMarkup As String
    End Structure
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SetWindowTheme(hwnd As IntPtr, pSubAppName As String, pSubIdList As String) As Integer
    End Function
    <Serializable()>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure SCROLLINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public nMin As Integer
        Public nMax As Integer
        Public nPage As Integer
        Public nPos As Integer
        Public nTrackPos As Integer
    End Structure
    <DllImport("user32.dll")>
    Private Shared Function GetScrollInfo(hwnd As IntPtr, nBar As Integer, ByRef lpsi As SCROLLINFO) As Integer
    End Function
    Protected Overrides Sub CreateHandle()
        ' The base call must run first, because Handle only becomes a valid window for
        ' SetWindowTheme after it.
        MyBase.CreateHandle()
        ' Passing Nothing as the sub-id list sends a null pointer, so only the sub-app name
        ' applies.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then SetWindowTheme(Handle, x.hh(-1155957014), Nothing)
        DoubleBuffering.Enable(Me)
    End Sub

End Class
