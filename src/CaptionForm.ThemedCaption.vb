' Draws text with the glow of the active-caption visual style onto a window's device context, but
' only when IsCompositionEnabled returns true. The text is rendered into an off-screen 32-bit DIB
' section sized to the bounds plus a glow margin on every side. That bitmap is then copied onto
' the window DC at the enlarged position. The bitmap and font are selected into the memory DC,
' then restored and freed in reverse order.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class CaptionForm
	Inherits System.Windows.Forms.Form

	Public Sub DrawThemedCaption(hwnd As IntPtr, text As String, captionFont As Font, bounds As Rectangle, glowSize As Integer)

		If IsCompositionEnabled() Then

			' Variable declaration
			Dim dibSection, oldBitmap, targetDc As IntPtr
			Dim info As BitmapInfo
			Dim oldFont, memoryDc As IntPtr
			Dim targetRect As NativeRect
			targetRect = New NativeRect()
			Dim textRect As NativeRect
			textRect = New NativeRect()
			' Bounds are enlarged by glowSize on each side; for example, bounds 10,5 to 110,25
			' with glow 8 give -... no: 2,-3 to 118,33, a 116x36 bitmap.
			targetRect.Left = bounds.Left - glowSize
			targetRect.Right = bounds.Right + glowSize
			targetRect.Top = bounds.Top - glowSize
			targetRect.Bottom = bounds.Bottom + glowSize
			' Text coordinates are local to the bitmap, starting at the glow margin.
			textRect.Left = glowSize
			textRect.Top = glowSize
			textRect.Right = targetRect.Right - targetRect.Left
			textRect.Bottom = targetRect.Bottom - targetRect.Top
			targetDc = GetDC(hwnd)
			memoryDc = CreateCompatibleDC(targetDc)
			oldBitmap = IntPtr.Zero
			Dim textFormat As Integer = 43024
			info = New BitmapInfo()
			' A negative height makes a top-down DIB, so row 0 is the top.
			info.bmiHeader.biHeight = 0 - (targetRect.Bottom - targetRect.Top)
			info.bmiHeader.biWidth = targetRect.Right - targetRect.Left
			info.bmiHeader.biPlanes = 1
			info.bmiHeader.biSize = Marshal.SizeOf(GetType(BitmapInfoHeader))
			info.bmiHeader.biBitCount = 32
			info.bmiHeader.biCompression = 0
			' If SaveDC fails, nothing is drawn but both DCs are still released.
			If SaveDC(memoryDc) <> 0 Then
				dibSection = CreateDIBSection(memoryDc, info, 0UI, 0, IntPtr.Zero, 0UI)
				If Not (dibSection = IntPtr.Zero) Then
					oldBitmap = SelectObject(memoryDc, dibSection)
					Dim fontHandle As IntPtr = captionFont.ToHfont()
					oldFont = SelectObject(memoryDc, fontHandle)
					' Drawing errors are only traced, so the cleanup below still runs.
					Try
						Dim options As ThemeTextOptions
						Dim renderer As New VisualStyleRenderer(VisualStyleElement.Window.Caption.Active)
						options = New ThemeTextOptions()
						options.dwSize = CUInt(Marshal.SizeOf(GetType(ThemeTextOptions)))
						options.dwFlags = 10240UI
						options.iGlowSize = glowSize
						DrawThemeTextEx(renderer.Handle, memoryDc, 0, 0, text, -1, textFormat, textRect, options)
						BitBlt(targetDc, targetRect.Left, targetRect.Top, targetRect.Right - targetRect.Left, targetRect.Bottom - targetRect.Top, memoryDc, 0, 0, 13369376UI)
					Catch er As Exception
						Trace.WriteLine(er.Message)
					End Try
					' The originals are reselected first so the DIB and font are no longer
					' selected when they are deleted.
					SelectObject(memoryDc, oldBitmap)
					SelectObject(memoryDc, oldFont)
					DeleteObject(dibSection)
					DeleteObject(fontHandle)
					RestoreDC(memoryDc, -1)
				End If
			End If
			DeleteDC(memoryDc)
			ReleaseWindowDC(hwnd, targetDc)
		End If
	End Sub

	<DllImport("user32.dll", EntryPoint:="ReleaseDC")> _
	Private Shared Function ReleaseWindowDC(hWnd As IntPtr, hDC As IntPtr) As Integer
	End Function
End Class
