' Draws a string with a glow around it, but only when IsCompositionEnabled returns true. The text
' is rendered with the theme API into an off-screen 32-bit bitmap that is larger than the caption
' rectangle by offset on every side. That bitmap is then copied onto the paint context, so the
' glow surrounds the text's original position. The selected bitmap and font are put back and
' deleted even if drawing throws.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class GlowCaptionForm
    Inherits System.Windows.Forms.Form

    Public Sub DrawGlowingCaption(ByVal hdc As IntPtr, ByVal str As String, ByVal font As Font, ByVal rect As Rectangle, ByVal offset As Integer)
        If IsCompositionEnabled() Then

            ' Get rectangle that is inflated by offset number of pixels.
            Dim rect_Experiment As CaptionRect = New CaptionRect()
            Dim rect_Body As CaptionRect = New CaptionRect()
            rect_Experiment.Left = rect.Left - offset
            rect_Experiment.Right = rect.Right + offset
            rect_Experiment.Top = rect.Top - offset
            rect_Experiment.Bottom = rect.Bottom + offset

            ' rect_Body is in bitmap coordinates. For example, rect 10,10,110,40 with offset 5
            ' gives an inflated 5,5,115,45 and a body of 5,5,110,40.
            rect_Body.Left = offset
            rect_Body.Top = offset
            rect_Body.Right = rect_Experiment.Right - rect_Experiment.Left
            rect_Body.Bottom = rect_Experiment.Bottom - rect_Experiment.Top

            Dim hdc_Paint As IntPtr = BeginPaint(hdc)
            Dim hdc_Paint_Memory As IntPtr = CreateCompatibleDC(hdc_Paint)
            Dim hbitmap_Paint_Previous As IntPtr = IntPtr.Zero
            Dim textFlags As Integer = 43024

            ' Prepare structure to transfer to the window.
            Dim dib As New DibBitmapInfo
            ' A negative height makes the DIB top-down, so row 0 is the top line, matching the
            ' coordinates used for drawing and copying.
            dib.Header.Height = -(rect_Experiment.Bottom - rect_Experiment.Top)
            dib.Header.Width = rect_Experiment.Right - rect_Experiment.Left
            dib.Header.Planes = 1
            dib.Header.Size = Marshal.SizeOf(GetType(DibHeader))
            dib.Header.BitCount = 32
            dib.Header.Compression = 0

            ' RestoreDC with -1 later pops the state saved here.
            If SaveDC(hdc_Paint_Memory) <> 0 Then

                Dim hbitmap_Paint As IntPtr = CreateDIBSection(hdc_Paint_Memory, dib, 0UI, 0, IntPtr.Zero, 0UI)

                If Not hbitmap_Paint = IntPtr.Zero Then

                    hbitmap_Paint_Previous = SelectObject(hdc_Paint_Memory, hbitmap_Paint)

                    ' ToHfont creates a font handle this method owns, so it is deleted after
                    ' drawing.
                    Dim hfont As IntPtr = font.ToHfont()
                    Dim hfont_previous As IntPtr = SelectObject(hdc_Paint_Memory, hfont)

                    Try

                        Dim render As New VisualStyleRenderer(VisualStyleElement.Window.Caption.Active)

                        Dim paint_options As New DrawTextOptions
                        paint_options.Size = CUInt(Marshal.SizeOf(GetType(DrawTextOptions)))
                        paint_options.Flags = 10240UI
                        paint_options.GlowSize = offset

                        ' Draw the glowing text into the memory bitmap.
                        DrawThemeTextEx(render.Handle, hdc_Paint_Memory, 0, 0, str, -1, textFlags, rect_Body, paint_options)

                        ' Copies the whole bitmap to the inflated rectangle's position on the
                        ' paint context.
                        BitBlt(hdc_Paint, rect_Experiment.Left, rect_Experiment.Top, rect_Experiment.Right - rect_Experiment.Left, rect_Experiment.Bottom - rect_Experiment.Top, hdc_Paint_Memory, 0, 0, 13369376UI)

                    Catch ex As Exception
                        ' Failures are only traced, and the cleanup below still runs.
                        Trace.WriteLine(ex.Message)
                    End Try

                    ' The original objects are reselected first so the bitmap and font are no
                    ' longer selected when they are deleted.
                    SelectObject(hdc_Paint_Memory, hbitmap_Paint_Previous)
                    SelectObject(hdc_Paint_Memory, hfont_previous)

                    DeleteObject(hbitmap_Paint)
                    DeleteObject(hfont)

                    RestoreDC(hdc_Paint_Memory, -1)

                End If

            End If

            ' The memory context is deleted whether or not SaveDC succeeded.
            DeleteDC(hdc_Paint_Memory)

        End If
    End Sub

End Class
