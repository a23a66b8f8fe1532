' Draws a caption string into an off-screen 32-bit bitmap whose size is the text bounds widened by
' the glow size on every side, then copies that bitmap onto the target device context. The handles
' created along the way are released before returning.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class TitleBarForm
    Inherits Form

    Public Sub DrawCaptionText(ByVal e As IntPtr, ByVal text As String, ByVal captionFont As Font, ByVal bounds As Rectangle, ByVal glowSize As Integer)
        If Not bes() Then Exit Sub
        ' Drawing with GDI+ will be unreliable, so we must guarantee 32-bit depth.

        Dim mhdc, buffer As IntPtr
        Dim bi As BitmapInfo

        Dim rect As BoundsRect
        Dim textRect As BoundsRect

        ' For outer edges.
        rect.rc = bounds.Left - glowSize
        rect.re = bounds.Right + glowSize
        rect.rd = bounds.Top - glowSize
        rect.rf = bounds.Bottom + glowSize

        ' Text coordinates are local to the bitmap, inset by glowSize at the top-left, while the
        ' right and bottom edges take the full outer width and height.
        textRect.rc = glowSize
        textRect.rd = glowSize
        textRect.re = rect.re - rect.rc
        textRect.rf = rect.rf - rect.rd

        mhdc = pq(e)
        Dim dc As IntPtr = pt(mhdc)
        buffer = IntPtr.Zero
        Dim flags As Integer = 43024

        bi = New BitmapInfo()
        bi.pu.py = -(rect.rf - rect.rd)
        bi.pu.px = rect.re - rect.rc
        bi.pu.pz = 1
        bi.pu.pw = Marshal.SizeOf(GetType(BitmapInfoHeader))
        bi.pu.qa = 32
        bi.pu.qb = 0

        If Not bet(dc) = 0 Then
            Dim hbitmap As IntPtr = pq(dc, bi, 0UI, 0, IntPtr.Zero, 0UI)
            If Not hbitmap = IntPtr.Zero Then
                buffer = pq(dc, hbitmap)
            Else
                pq(dc, New IntPtr(-1))
                bev(dc)
                Exit Sub
            End If
            Dim hFont As IntPtr = captionFont.ToHfont()
            Dim previousFont As IntPtr = pq(dc, hFont)
            ' Exceptions here are only traced, so the restore and release steps below still run.
            Try
                Dim theme As New VisualStyleRenderer(VisualStyleElement.Window.Caption.Active)
                Dim options As New TextOptions()
                options.qh = CUInt(Marshal.SizeOf(GetType(TextOptions)))
                options.qi = 10240UI
                options.qt = glowSize

                ' For reference: https://msdn.microsoft.com/en-us/library/bb773232
                pq(theme.Handle, dc, 0, 0, text, -1, flags, textRect, options)

                pq(mhdc, rect.rc, rect.rd, rect.re - rect.rc, rect.rf - rect.rd, dc, 0, 0, 13369376UI)
            Catch ex As Exception
                Trace.WriteLine(ex.Message)
            End Try
            ' The earlier selections are restored before the bitmap and font handles are released.
            pq(dc, buffer)
            pq(dc, previousFont)
            beu(hbitmap)
            beu(hFont)
            pq(dc, New IntPtr(-1))
            bev(dc)
        Else
            bev(dc)
        End If
    End Sub

End Class
