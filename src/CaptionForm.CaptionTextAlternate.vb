' Draws caption text with a glow by rendering it into an off-screen bitmap and copying that bitmap
' onto a window's device context. DrawCaptionText returns at once unless composition is enabled.
' Otherwise it builds a 32-bit bitmap sized to the caption bounds grown by the glow on every side,
' selects the bitmap and the font into a memory DC, draws the themed text, and copies the result
' to the window. It then restores the selections and deletes the objects before it deletes the
' memory DC and releases the window DC.
Imports System.Runtime.InteropServices

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CaptionForm
    Inherits Form

    Public Sub DrawCaptionText(ByVal hwnd As IntPtr, ByVal captionText As String, ByVal captionFont As Font, ByVal captionBounds As Rectangle, ByVal glowSize As Integer)
        Dim dib, memoryDc, windowDc, oldBitmap As IntPtr
        Dim bmi As BitmapInfo
        Dim outerRect, textRect As CaptionRect
        Dim format As Integer


        If Not IsCompositionEnabled() Then Return

        outerRect = New CaptionRect
        textRect = New CaptionRect

        ' Grows the bounds by the glow on all four sides. For example, Left 10, Right 110 and glow
        ' 8 give 2 to 118, which is 116 pixels wide.
        outerRect.Left = captionBounds.Left - glowSize
        outerRect.Right = captionBounds.Right + glowSize
        outerRect.Top = captionBounds.Top - glowSize
        outerRect.Bottom = captionBounds.Bottom + glowSize

        ' These are bitmap coordinates, so the text starts glowSize in from the top-left corner
        ' and extends to the full bitmap width and height.
        textRect.Left = glowSize
        textRect.Top = glowSize
        textRect.Right = outerRect.Right - outerRect.Left
        textRect.Bottom = outerRect.Bottom - outerRect.Top

        windowDc = GetDC(hwnd)
        memoryDc = CreateCompatibleDC(windowDc)
        dib = IntPtr.Zero
        format = CInt(&HA810)

        bmi = New BitmapInfo
        ' The negative height makes the bitmap top-down, so row 0 is the top and it matches
        ' textRect.
        bmi.Header.Height = -(outerRect.Bottom - outerRect.Top)
        bmi.Header.Width = outerRect.Right - outerRect.Left
        bmi.Header.Planes = 1
        bmi.Header.Size = Marshal.SizeOf(GetType(BitmapInfoHeader))
        bmi.Header.BitCount = 32
        bmi.Header.Compression = 0

        ' A zero result means the DC state could not be saved, so nothing is drawn. The saved
        ' state is what RestoreDC(-1) brings back.
        If SaveDC(memoryDc) <> 0 Then
            dib = CreateDIBSection(memoryDc, bmi, 0UI, 0, IntPtr.Zero, 0UI)
            If dib <> IntPtr.Zero Then
                oldBitmap = SelectObject(memoryDc, dib)
                Dim hFont As IntPtr = captionFont.ToHfont()
                Dim oldFont As IntPtr = SelectObject(memoryDc, hFont)
                ' Exceptions are only traced, so the cleanup after the Try still runs.
                Try
                    Dim options As New DrawTextOptions
                    Dim renderer As New Windows.Forms.VisualStyles.VisualStyleRenderer(Windows.Forms.VisualStyles.VisualStyleElement.Window.Caption.Active)
                    options.Size = CUInt(Marshal.SizeOf(GetType(DrawTextOptions)))
                    options.Flags = &H2800UI
                    options.GlowSize = glowSize
                    DrawThemeTextEx(renderer.Handle, memoryDc, 0, 0, captionText, -1, format, textRect, options)
                    ' Copies the whole bitmap to outerRect's position, so the glow lands around
                    ' the caption bounds.
                    BitBlt(windowDc, outerRect.Left, outerRect.Top, outerRect.Right - outerRect.Left, outerRect.Bottom - outerRect.Top, memoryDc, 0, 0, &HCC0020UI)
                Catch ex As Exception
                    Trace.WriteLine(ex.Message)
                End Try
                Call SelectObject(memoryDc, oldBitmap) 'Returning old bitmap
                Call SelectObject(memoryDc, oldFont) 'Returning old font

                Call DeleteObject(dib)
                Call DeleteObject(hFont)
                Call RestoreDC(memoryDc, -1) 'Restoring DC state 
            End If
        End If
        Call DeleteDC(memoryDc)
        Call ReleaseWindowDc(hwnd, windowDc)

    End Sub

    ''' <summary>
    ''' This is ReleaseDC under another name, paired with the GetDC call in DrawCaptionText.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ReleaseDC")>
    Private Shared Function ReleaseWindowDc(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    End Function

End Class
