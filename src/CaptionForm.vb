' Shows a small topmost notification window near the lower right of the primary screen's working
' area, stacked above other open forms named "OSD". It fades in while rising and is kept from
' taking focus. The constructor stores the watched process and duration, fills the labels and
' shows the form. The Load handler then positions it, starts the fade timer and launches the
' background workers. One worker polls for a main window of the watched process, the other waits
' out the duration or the process's exit, and whichever finishes first disposes the form.
Imports System.Runtime.InteropServices

''' <summary>
''' Allows you to show a OSD window.
''' </summary>
Public NotInheritable Class CaptionForm

    ''' <summary>
    ''' Initializes a new instance of the OSD class.
    ''' </summary>
    ''' <param name="message">Message</param>
    ''' <param name="title">Title</param>
    ''' <param name="targetProcess">Process Wrapper</param>
    ''' <param name="duration">How long the message is shown, in milliseconds.</param>
    Public Sub New(ByVal message As String, ByVal title As String, ByVal targetProcess As DumpProcess, Optional ByVal duration As Integer = 0)
        MyBase.new()

        'Aufruf der Designerunterstützung
        InitializeComponent()

        _watchedProcess = targetProcess
        _durationMs = duration

        ' For title "Save" and message "Done" this gives "Save >> Done" followed by a line break.
        _messageText = title + " >> " + message + vbNewLine

        If IsAeroEnabled() Then
            Me.BackColor = SystemColors.Window
        End If

        TitleLabel.Text = _messageText
        If _durationMs > 0 Then
            ' VB's / is floating-point division, so 3000 ms fills "%1" with 3 and 2500 ms with
            ' 2.5; with no duration the placeholder is left as it is.
            MessageLabel.Text = MessageLabel.Text.Replace("%1", _durationMs / 1000)
        End If
        ' Manual placement makes Windows honour the Location computed in the Load handler instead
        ' of choosing its own.
        Me.StartPosition = FormStartPosition.Manual
        ' Show raises Load, which reads _watchedProcess and _durationMs, so both must be assigned
        ' before this call.
        Show()
    End Sub

    Private _watchedProcess As DumpProcess
    Private _durationMs As Integer
    Private _frameMargins As New Margins(-1, 0, 0, 0)
    Private _formIndex As Integer = 1
    ''' <summary>
    ''' Taken once when the form is created, so later changes to the working area are not picked up.
    ''' </summary>
    Private _workArea As Rectangle = Screen.PrimaryScreen.WorkingArea
    ''' <summary>
    ''' Running total of the heights of matching open forms plus a gap after each, used to lift this
    ''' form above them.
    ''' </summary>
    Private _stackHeight As Integer
    Private _messageText As String

    <DllImport("dwmapi.dll")> _
    Private Shared Sub DwmIsCompositionEnabled(ByRef enabled As Integer)
    End Sub
    <DllImport("dwmapi.dll")> _
    Private Shared Sub DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, ByRef margins As Margins)
    End Sub
    <DllImport("user32.dll")> _
    Private Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32.dll")> _
    Private Shared Function SaveDC(ByVal hdc As IntPtr) As Integer
    End Function
    <DllImport("user32.dll")> _
    Private Shared Function ReleaseDC(ByVal hdc As IntPtr, ByVal state As Integer) As Integer
    End Function
    <DllImport("gdi32.dll")> _
    Private Shared Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32.dll", ExactSpelling:=True)> _
    Private Shared Function SelectObject(ByVal hdc As IntPtr, ByVal obj As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32.dll")> _
    Private Shared Function DeleteObject(ByVal obj As IntPtr) As Boolean
    End Function
    <DllImport("gdi32.dll")> _
    Private Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
    End Function
    <DllImport("gdi32.dll")> _
    Private Shared Function BitBlt(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal srcHdc As IntPtr, ByVal srcX As Integer, ByVal srcY As Integer, ByVal rop As UInteger) As Boolean
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function DrawThemeTextEx(ByVal theme As IntPtr, ByVal hdc As IntPtr, ByVal partId As Integer, ByVal stateId As Integer, ByVal text As String, ByVal length As Integer, ByVal flags As Integer, ByRef rect As CaptionRect, ByRef options As DrawTextOptions) As Integer
    End Function
    <DllImport("gdi32.dll")> _
    Private Shared Function CreateDIBSection(ByVal hdc As IntPtr, ByRef info As BitmapInfo, ByVal usage As UInteger, ByVal bits As Integer, ByVal section As IntPtr, ByVal offset As UInteger) As IntPtr
    End Function

    ''' <summary>
    ''' Field order mirrors the native DTTOPTS layout that DrawThemeTextEx reads; VB structures
    ''' marshal sequentially, so reordering fields would misalign the native data.
    ''' </summary>
    Private Structure DrawTextOptions
        Public Size As UInteger
        Public Flags As UInteger
        Public TextColor As UInteger
        Public BorderColor As UInteger
        Public ShadowColor As UInteger
        Public TextShadowType As Integer
        Public ShadowOffset As Point2
        Public BorderSize As Integer
        Public FontPropCount As Integer
        Public FontProps As Integer
        Public ColorPropCount As Integer
        Public ColorProps As Integer
        Public GlowSize As Integer
        Public DrawTextCallback As IntPtr
        Public CallbackParam As Integer
    End Structure

    Private Structure Point2
        Public X As Integer
        Public Y As Integer
    End Structure

    Private Structure BitmapInfo
        Public Header As BitmapInfoHeader
        Public Colors As RgbQuad
    End Structure

    ''' <summary>
    ''' Mirrors the native BITMAPINFOHEADER; Size must hold the marshalled size of this structure,
    ''' which PaintLayered fills in.
    ''' </summary>
    Private Structure BitmapInfoHeader
        Public Size As Integer
        Public Width As Integer
        Public Height As Integer
        Public Planes As Short
        Public BitCount As Short
        Public Compression As Integer
        Public SizeImage As Integer
        Public XPelsPerMeter As Integer
        Public YPelsPerMeter As Integer
        Public ClrUsed As Integer
        Public ClrImportant As Integer
    End Structure

    Private Structure RgbQuad
        Public Blue As Byte
        Public Green As Byte
        Public Red As Byte
        Public Reserved As Byte
    End Structure

    Private Structure CaptionRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Field order matches the native MARGINS structure, while the constructor takes its arguments
    ''' as left, right, top, bottom.
    ''' </summary>
    Public Structure Margins
        Public LeftWidth As Integer
        Public RightWidth As Integer
        Public TopHeight As Integer
        Public BottomHeight As Integer

        Public Sub New(ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer)
            LeftWidth = left
            TopHeight = top
            RightWidth = right
            BottomHeight = bottom
        End Sub
    End Structure


#Region "Window Style"

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Const WS_EX_TOPMOST As Integer = 8
            Const WS_EX_NOACTIVATE As Integer = 134217728

            Dim cp As CreateParams = MyBase.CreateParams
            ' Topmost keeps the window above normal windows, and no-activate stops it from taking
            ' focus when shown or clicked, matching ShowWithoutActivation.
            cp.ExStyle = cp.ExStyle Or WS_EX_TOPMOST Or WS_EX_NOACTIVATE
            Return cp
        End Get
    End Property

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case 33 ' WM_MOUSEACTIVATE
                ' Answering a mouse click with MA_NOACTIVATE keeps focus in whatever window the
                ' user was working in.
                m.Result = New IntPtr(3) ' MA_NOACTIVATE
                Return
            ' This message is deliberately not passed to the base handler, so default hit-testing
            ' for the window does not run.
            Case 132 ' WM_NCHITTEST
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

#End Region

    Private Function IsAeroEnabled() As Boolean
        ' The check keeps the dwmapi call from running on non-NT systems or on versions before NT
        ' 6, where that library is not available.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Environment.OSVersion.Version.Major < 6 Then
            IsAeroEnabled = False
        Else
            Dim enabled As Integer = 0
            DwmIsCompositionEnabled(enabled)
            If enabled > 0 Then
                IsAeroEnabled = True
            Else
                IsAeroEnabled = False
            End If
        End If
    End Function

    Public Sub PaintLayered(ByVal g As Graphics, ByVal bounds As Rectangle)
        Dim rect As CaptionRect
        rect = New CaptionRect
        rect.Left = bounds.Left
        rect.Right = bounds.Right
        rect.Top = bounds.Top
        rect.Bottom = bounds.Bottom
        ' GetHdc locks the Graphics object until ReleaseHdc at the end, so no Graphics drawing may
        ' happen in between.
        Dim destHdc As IntPtr = g.GetHdc()
        Dim memHdc As IntPtr = CreateCompatibleDC(destHdc)
        Dim bitmap As IntPtr
        Dim oldBitmap As IntPtr = IntPtr.Zero
        Dim info As BitmapInfo
        info = New BitmapInfo
        ' A negative height asks for a top-down DIB with row 0 at the top; bounds of 200x50 give
        ' Width 200 and Height -50.
        info.Header.Height = -(rect.Bottom - rect.Top)
        info.Header.Width = rect.Right - rect.Left
        info.Header.Planes = 1
        info.Header.Size = Marshal.SizeOf(GetType(BitmapInfoHeader))
        info.Header.BitCount = 32
        info.Header.Compression = 0
        ' Bitmap work happens only if SaveDC succeeds, but DeleteDC and ReleaseHdc run either way
        ' so both DCs are always freed.
        If SaveDC(memHdc) <> 0 Then
            bitmap = CreateDIBSection(memHdc, info, 0, 0, IntPtr.Zero, 0)
            If Not (bitmap = IntPtr.Zero) Then
                oldBitmap = SelectObject(memHdc, bitmap)
                ' SRCCOPY
                BitBlt(destHdc, rect.Left, rect.Top, rect.Right - rect.Left, rect.Bottom - rect.Top, memHdc, 0, 0, &HCC0020UI)
            End If
            ' The previous bitmap is selected back before DeleteObject, because GDI does not
            ' delete a bitmap that is still selected into a DC.
            SelectObject(memHdc, oldBitmap)
            DeleteObject(bitmap)
            RestoreMemoryDC(memHdc, -1)
        End If
        DeleteDC(memHdc)
        g.ReleaseHdc()
    End Sub

    Private Sub StepFade(ByVal sender As Object, ByVal e As EventArgs) Handles FadeTimer.Tick
        If Me.Opacity = 1 Then
            FadeTimer.Dispose()
        Else
            Me.Opacity += 0.1
            ' Each tick raises opacity by 0.1 and lifts the form by ScreenDpi/80 pixels. Starting
            ' from 0, ten ticks at 96 DPI lift it about 12 pixels, the same as the ScreenDpi/8
            ' offset added in the Load handler.
            Me.Location = New Point(Me.Location.X, Me.Location.Y - (AppConfig.ScreenDpi / 80))
        End If
    End Sub

    Private Sub WatchTargetProcess(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles MainWindowWorker.DoWork
        ' Polls until the watched process exits or one of the window checks below matches; leaving
        ' the loop ends DoWork and closes the form.
        While Not _watchedProcess.HasExited ' On Windows an exited process's MainWindowHandle throws and ends the loop; not under Mono.
            'Main window of the watched process
            If _watchedProcess.acs AndAlso _watchedProcess.MainWindowHandle = Captvty.Functions.cgs Then
                Exit While
            End If
            'Processes with the same name
            For Each p As Process In Process.GetProcessesByName(_watchedProcess.acu)
                Try
                    ' A same-named process counts only if ProcessLookup.bjg maps it to the watched
                    ' process's Id. It must also have a non-blank window title or be named
                    ' "explorer" or "OneDrive", and its MainWindowHandle must equal
                    ' Captvty.Functions.cgs.
                    If ProcessLookup.bjg(p.Id).Id = _watchedProcess.Id _
                        AndAlso (String.IsNullOrEmpty(p.MainWindowTitle.Trim) = False _
                        Or _watchedProcess.acu = "explorer" Or _watchedProcess.acu = "OneDrive") _
                        AndAlso p.MainWindowHandle = Captvty.Functions.cgs Then
                        Exit While
                    End If
                Catch ex As Exception
                End Try
            Next
            ' A 20 ms pause keeps the poll from spinning a core while still reacting quickly.
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Sub CloseOnWatchComplete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MainWindowWorker.RunWorkerCompleted
        ' BackgroundWorker raises RunWorkerCompleted even when DoWork throws, putting the
        ' exception in e.Error. The MainWindowHandle exception on an exited process therefore
        ' still closes the form. The event comes back on the UI thread because the worker was
        ' started from Load.
        Me.Dispose(True)
    End Sub

    Private Sub WaitForClose(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ProcessWorker.DoWork
        ' With a duration the form lives that many milliseconds; otherwise it checks once a
        ' second. With no process, the loop exits after its first one-second sleep.
        If _durationMs > 0 Then
            Threading.Thread.Sleep(_durationMs)
        Else
            Do
                Threading.Thread.Sleep(1000)
            Loop Until (_watchedProcess Is Nothing OrElse _watchedProcess.HasExited = True)
        End If
    End Sub

    Private Sub CloseOnWaitComplete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProcessWorker.RunWorkerCompleted
        Me.Dispose(True)
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Every open form whose Name is "OSD" adds its height plus a ScreenDpi/8 gap, so each new
        ' notification sits above the earlier ones.
        For Each o As Form In Application.OpenForms
            If o.Name = "OSD" Then
                _formIndex += 1
                _stackHeight += o.Height + AppConfig.ScreenDpi / 8
            End If
        Next o

        ' At 96 DPI the gap is 12. For a 300x80 form, a 1920x1040 work area and a stack height of
        ' 92, x is 1920-300-12 = 1608 and y is 1040-92+12 = 960. The fade then lifts it to about
        ' 948.
        Me.Location = New Point(_workArea.Width - Me.Width - (AppConfig.ScreenDpi / 8), _workArea.Height - _stackHeight + (AppConfig.ScreenDpi / 8))

        FadeTimer.Start()
        If _watchedProcess IsNot Nothing Then
            ' The window-polling worker runs only when a process was supplied.
            MainWindowWorker.RunWorkerAsync()
        End If
        ' The timing worker always runs, so the form still closes after its duration or its
        ' process's exit.
        ProcessWorker.RunWorkerAsync()
    End Sub


End Class
