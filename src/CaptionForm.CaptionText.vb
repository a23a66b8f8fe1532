' Draws caption text with a glow onto a window's device context, but only when IsAeroEnabled
' returns true. The text is rendered off-screen into a 32-bit top-down DIB section selected into a
' memory DC, using the active window caption theme. That bitmap is then copied onto the window DC
' at the padded bounds. Objects are selected back out before they are deleted, and the DCs are
' released last.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles

Partial Public NotInheritable Class CaptionForm
    Inherits Form

    Public Sub DrawCaptionText(ByVal hwnd As IntPtr, ByVal text As String, ByVal textFont As Font, ByVal bounds As Rectangle, ByVal glow As Integer)
        If IsAeroEnabled() Then
            Dim outerRect As CaptionRect = New CaptionRect()
            Dim textRect As CaptionRect = New CaptionRect()
            ' The outer rectangle pads bounds by glow on every side so the glow is not clipped:
            ' bounds (10,10)-(110,30) with glow 5 gives outer (5,5)-(115,35), a 110x30 bitmap.
            outerRect.Left = bounds.Left - glow
            outerRect.Right = bounds.Right + glow
            outerRect.Top = bounds.Top - glow
            outerRect.Bottom = bounds.Bottom + glow
            ' The text rectangle is in bitmap coordinates: with the example above it is
            ' (5,5)-(110,30), inset by glow only at the left and top.
            textRect.Left = glow
            textRect.Top = glow
            textRect.Right = outerRect.Right - outerRect.Left
            textRect.Bottom = outerRect.Bottom - outerRect.Top
            Dim screenDc As IntPtr = GetDC(hwnd)
            Dim memDc As IntPtr = CreateCompatibleDC(screenDc)
            Dim bitmap As IntPtr
            Dim oldBitmap As IntPtr = IntPtr.Zero
            Dim oldFont As IntPtr
            Dim format As Integer = 43024
            Dim bitmapInfo As BitmapInfo = New BitmapInfo()
            ' A negative height makes the DIB top-down, so bitmap row 0 is the top line of the
            ' text.
            bitmapInfo.Header.Height = -(outerRect.Bottom - outerRect.Top)
            bitmapInfo.Header.Width = outerRect.Right - outerRect.Left
            bitmapInfo.Header.Planes = 1
            bitmapInfo.Header.Size = Marshal.SizeOf(GetType(BitmapInfoHeader))
            bitmapInfo.Header.BitCount = 32
            bitmapInfo.Header.Compression = 0
            ' SaveDC returns 0 on failure; then nothing is drawn, but the memory DC is still
            ' deleted and the screen DC released.
            If SaveDC(memDc) <> 0 Then
                bitmap = CreateDIBSection(memDc, bitmapInfo, 0UI, 0, IntPtr.Zero, 0UI)
                If bitmap <> IntPtr.Zero Then
                    oldBitmap = SelectObject(memDc, bitmap)
                    ' ToHfont creates a new GDI font handle that this method owns and deletes once
                    ' drawing ends.
                    Dim fontHandle As IntPtr = textFont.ToHfont()
                    oldFont = SelectObject(memDc, fontHandle)
                    Try
                        Dim renderer As VisualStyleRenderer = New VisualStyleRenderer(VisualStyleElement.Window.Caption.Active)
                        Dim options As DrawTextOptions = New DrawTextOptions()
                        options.Size = CUInt(Marshal.SizeOf(GetType(DrawTextOptions)))
                        options.Flags = 10240UI
                        options.GlowSize = glow
                        ' A length of -1 makes DrawThemeTextEx measure the whole null-terminated
                        ' string.
                        DrawThemeTextEx(renderer.Handle, memDc, 0, 0, text, -1, format, textRect, options)
                        BitBlt(screenDc, outerRect.Left, outerRect.Top, outerRect.Right - outerRect.Left, outerRect.Bottom - outerRect.Top, memDc, 0, 0, 13369376UI)
                    Catch ex As Exception
                        Trace.WriteLine(ex.Message)
                    End Try
                    ' The original bitmap and font are selected back before deletion, because GDI
                    ' objects still selected into a DC should not be deleted.
                    SelectObject(memDc, oldBitmap)
                    SelectObject(memDc, oldFont)
                    DeleteObject(bitmap)
                    DeleteObject(fontHandle)
                    ' A saved-state index of -1 restores the most recent SaveDC state, pairing
                    ' with the call above.
                    RestoreMemoryDC(memDc, -1)
                End If
            End If
            DeleteDC(memDc)
            ReleaseScreenDC(hwnd, screenDc)
        End If
    End Sub

    ''' <summary>
    ''' Aliases give the gdi32 and user32 entry points names that state which DC each one handles.
    ''' </summary>
    Private Declare Function RestoreMemoryDC Lib "gdi32.dll" Alias "RestoreDC" (ByVal hdc As IntPtr, ByVal savedDc As Integer) As Boolean
    Private Declare Function ReleaseScreenDC Lib "user32.dll" Alias "ReleaseDC" (ByVal hWnd As IntPtr, ByVal hdc As IntPtr) As Integer
End Class
