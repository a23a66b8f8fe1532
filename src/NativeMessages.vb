Imports System.Runtime.InteropServices

''' <summary>
''' The Windows list view messages' structures, and the window queries that read them.
''' </summary>
Friend NotInheritable Class NativeMessages

    <DllImport("user32.dll")>
    Private Shared Function GetUpdateRect(hWnd As IntPtr, ByRef rect As id, bErase As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' NMHDR: bfo is the notification code.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure ik
        Public hwndFrom As IntPtr
        Public idFrom As IntPtr
        Public bfo As Integer
    End Structure

    ''' <summary>
    ''' RECT.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure id
        Public bef As Integer
        Public beg As Integer
        Public beh As Integer
        Public bei As Integer
    End Structure

    ''' <summary>
    ''' NMCUSTOMDRAW: bfg is the drawing stage, bfh the device context.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure iv
        Public hdr As ik
        Public bfg As Integer
        Public bfh As IntPtr
        Public rc As id
        Public dwItemSpec As IntPtr
        Public uItemState As Integer
        Public lItemlParam As IntPtr
    End Structure

    ''' <summary>
    ''' NMLVCUSTOMDRAW, of which the list view reads the common part.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure it
        Public bgq As iv
    End Structure

    ''' <summary>
    ''' The horizontal span of a column of the list: X its left edge, Y its right edge.
    ''' </summary>
    Public Shared Function awt(list As ListView, column As Integer) As Point
        Dim left As Integer = 0
        For Each header As ColumnHeader In list.Columns
            If header.DisplayIndex < list.Columns(column).DisplayIndex Then left += header.Width
        Next
        Return New Point(left, left + list.Columns(column).Width)
    End Function

    ''' <summary>
    ''' GetUpdateRect: the part of a window that waits to be painted, and non-zero when there is
    ''' one. Only Windows keeps such a part for a native window.
    ''' </summary>
    Public Shared Function awu(hWnd As IntPtr, ByRef rect As id, bErase As Boolean) As Integer
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return 0
        Return If(GetUpdateRect(hWnd, rect, bErase), 1, 0)
    End Function

End Class
