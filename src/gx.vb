' Contains three unrelated groups of code. The first is a set of small resolver classes; each
' turns one value from an AmfReader into an object by calling a single reader method. The second
' is a shared state object for transport stream handling, holding PIDs, program map tables, timing
' offsets and wait handles that let threads wait on one another. The third is a set of Windows
' Forms controls for choosing media players: a PlayerButton, when clicked, asks its parent
' PlayerButtonPanel to clear the old selection before recording itself as selected. The panel
' reorders, adds, removes and saves buttons, and PlayerList holds player objects and can insert
' the two built-in kinds.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Resolves a reference: reads a 32-bit index and returns the object the reader already registered
''' under it, instead of reading a new value.
''' </summary>
Friend NotInheritable Class Int32Deserializer
    Implements IObjectResolver

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Dim value As Integer = reader.ReadInt32()
        Return reader.GetReference(value)
    End Function
End Class

Friend NotInheritable Class NullDeserializer
    Implements IObjectResolver

    ''' <summary>
    ''' Consumes no bytes from the reader; the value is null with no payload.
    ''' </summary>
    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return Nothing
    End Function
End Class

Friend NotInheritable Class DoubleDeserializer
    Implements IObjectResolver

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return reader.ReadDouble()
    End Function
End Class

Friend NotInheritable Class ObjectDeserializer
    Implements IObjectResolver

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return reader.ReadObject()
    End Function
End Class

Friend NotInheritable Class ObjectValueDeserializer
    Implements IObjectResolver

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return reader.ReadValue()
    End Function
End Class

Friend NotInheritable Class StringDeserializer
    Implements IObjectResolver

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return reader.ReadString()
    End Function
End Class

Friend NotInheritable Class ElementDeserializer
    Implements IObjectResolver

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return reader.ReadElement()
    End Function
End Class

''' <summary>
''' Shared by threads that read and play a transport stream. Wait handles order their work, and the
''' plain fields are read and written through get/set pairs with no locking of their own.
''' </summary>
Public NotInheritable Class TransportStreamState
    ''' <summary>
    ''' Starts closed; once OpenGate sets it, it stays open, so every later WaitForGate returns at
    ''' once.
    ''' </summary>
    Private ReadOnly _gate As New ManualResetEvent(False)
    ''' <summary>
    ''' Created signaled, so the first waiter passes and the handle resets itself; a writer must
    ''' call Set on it to let the next waiter in, which makes it act as a lock.
    ''' </summary>
    Public ReadOnly WriteLock As New AutoResetEvent(True)
    ''' <summary>
    ''' Created unsignaled; each Set releases one waiter and then resets.
    ''' </summary>
    Public ReadOnly ReadySignal As New AutoResetEvent(False)

    Public Sub WaitForGate()
        _gate.WaitOne()
    End Sub

    Public Sub OpenGate()
        Me._gate.[Set]()
    End Sub

    Private _lastPacketTime As DateTime
    Public Function GetLastPacketTime() As DateTime
        Return _lastPacketTime
    End Function

    Public Sub SetLastPacketTime(e As DateTime)
        _lastPacketTime = e
    End Sub

    Private _lastCheckTime As DateTime
    Public Function GetLastCheckTime() As DateTime
        Return _lastCheckTime
    End Function

    Public Sub SetLastCheckTime(e As DateTime)
        _lastCheckTime = e
    End Sub

    Private _isReady As Boolean
    Public Function GetIsReady() As Boolean
        Return _isReady
    End Function

    Public Sub SetIsReady(e As Boolean)
        _isReady = e
    End Sub

    ''' <summary>
    ''' Keyed by stream type, so each type holds at most one PID; a second AddPid for the same type
    ''' throws from Dictionary.Add.
    ''' </summary>
    Private ReadOnly _pids As New Dictionary(Of StreamType, UShort)()
    Public Function ContainsPid(e As StreamType) As Boolean
        For Each pair As KeyValuePair(Of StreamType, UShort) In Me._pids
            If pair.Key = e Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns 0 when the type has no PID, which cannot be told apart from a stored PID of 0; call
    ''' ContainsPid first when that matters.
    ''' </summary>
    Public Function GetPidValue(e As StreamType) As UShort
        For Each pair As KeyValuePair(Of StreamType, UShort) In Me._pids
            If pair.Key = e Then
                Return pair.Value
            End If
        Next
        Return 0
    End Function

    Public Sub AddPid(e As StreamType, pid As UShort)
        Me._pids.Add(e, pid)
    End Sub

    Private ReadOnly _pmts As New Dictionary(Of StreamType, Captvty.Demuxers.MPEG2TS.Tables.ProgramMapTable)()
    Public Function ContainsPmt(e As StreamType) As Boolean
        For Each pair As KeyValuePair(Of StreamType, Captvty.Demuxers.MPEG2TS.Tables.ProgramMapTable) In _pmts
            If pair.Key = e Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True once a table is stored under the H.264 key, even if that table has no matching map;
    ''' HasVideoAndAudio checks the maps themselves.
    ''' </summary>
    Public Function HasVideoStream() As Boolean
        Return Me.ContainsPmt(StreamType.H264Video)
    End Function

    Public Function HasAudioStream() As Boolean
        Return Me.ContainsPmt(StreamType.AacAudio)
    End Function

    Public Function GetPmt(e As StreamType) As Captvty.Demuxers.MPEG2TS.Tables.ProgramMapTable
        For Each pair As KeyValuePair(Of StreamType, Captvty.Demuxers.MPEG2TS.Tables.ProgramMapTable) In _pmts
            If pair.Key = e Then
                Return pair.Value
            End If
        Next
        Return Nothing
    End Function

    Public Sub AddPmt(e As StreamType, pmt As Captvty.Demuxers.MPEG2TS.Tables.ProgramMapTable)
        Me._pmts.Add(e, pmt)
    End Sub

    ''' <summary>
    ''' Stricter than HasVideoStream and HasAudioStream: both tables must be stored and each must
    ''' contain a map whose stream type matches its key.
    ''' </summary>
    Public Function HasVideoAndAudio() As Boolean
        Return Me.GetVideoProgramMap() IsNot Nothing AndAlso Me.GetAudioProgramMap() IsNot Nothing
    End Function

    Public Function GetAudioProgramMap() As Captvty.Demuxers.MPEG2TS.Tables.ProgramMap
        Return Me.FindProgramMap(StreamType.AacAudio)
    End Function

    Public Function GetVideoProgramMap() As Captvty.Demuxers.MPEG2TS.Tables.ProgramMap
        Return Me.FindProgramMap(StreamType.H264Video)
    End Function

    ''' <summary>
    ''' Two-level lookup: it finds the table stored under the type, then scans that table's maps for
    ''' one with the same stream type. It returns Nothing when either step finds nothing.
    ''' </summary>
    Private Function FindProgramMap(e As StreamType) As Captvty.Demuxers.MPEG2TS.Tables.ProgramMap
        Dim pmt As Captvty.Demuxers.MPEG2TS.Tables.ProgramMapTable = GetPmt(e)
        If pmt Is Nothing Then Return Nothing
        For Each map As Captvty.Demuxers.MPEG2TS.Tables.ProgramMap In pmt
            If map.GetStreamType() = e Then Return map
        Next
        Return Nothing
    End Function

    Private _audioOffset As TimeSpan?
    Private _videoOffset As TimeSpan?
    ''' <summary>
    ''' Manual-reset signals stay set after the first Set, so a thread that starts waiting after the
    ''' offset arrives does not block.
    ''' </summary>
    Private ReadOnly _videoOffsetSignal As New ManualResetEventSlim()
    Private ReadOnly _audioOffsetSignal As New ManualResetEventSlim()
    Private ReadOnly _pendingSignal As New ManualResetEventSlim()

    Public Function GetAudioOffset() As TimeSpan?
        Return _audioOffset
    End Function

    ''' <summary>
    ''' Signals even when the value is Nothing, so waiters must check the value itself and not only
    ''' the signal.
    ''' </summary>
    Public Sub SetAudioOffset(e As TimeSpan?)
        _audioOffset = e
        _audioOffsetSignal.[Set]()
    End Sub

    Public Function GetVideoOffset() As TimeSpan?
        Return _videoOffset
    End Function

    Public Sub SetVideoOffset(e As TimeSpan?)
        _videoOffset = e
        _videoOffsetSignal.[Set]()
    End Sub

    Public Function GetVideoOffsetSignal() As ManualResetEventSlim
        Return _videoOffsetSignal
    End Function

    Public Function GetAudioOffsetSignal() As ManualResetEventSlim
        Return _audioOffsetSignal
    End Function

    Private _playbackRate As Single
    Public Function GetPendingSignal() As ManualResetEventSlim
        Return _pendingSignal
    End Function

    Private _pendingCount As Integer

    Public Function GetPlaybackRate() As Single
        Return _playbackRate
    End Function

    Public Sub SetPlaybackRate(e As Single)
        _playbackRate = e
    End Sub

    Public Function GetPendingCount() As Integer
        Return _pendingCount
    End Function

    ''' <summary>
    ''' Setting the count releases anything waiting on the pending signal; DecrementPendingCount
    ''' changes only the number and does not signal.
    ''' </summary>
    Public Sub SetPendingCount(e As Integer)
        _pendingCount = e
        _pendingSignal.[Set]()
    End Sub

    Public Sub DecrementPendingCount()
        _pendingCount -= 1
    End Sub

    Private _isFullscreen As Boolean
    Public Function GetIsFullscreen() As Boolean
        Return _isFullscreen
    End Function

    Public Sub SetIsFullscreen(e As Boolean)
        _isFullscreen = e
    End Sub

    Private _isPaused As Boolean
    Public Function GetIsPaused() As Boolean
        Return _isPaused
    End Function

    Public Sub SetIsPaused(e As Boolean)
        _isPaused = e
    End Sub

    ''' <summary>
    ''' Uses 8191, the largest 13-bit value, as the low bits, so the written field is all ones
    ''' except for pid's top three bits.
    ''' </summary>
    Public Sub WritePid(ByRef bytes As Byte(), offset As Integer, pid As UShort)
        WritePid(bytes, offset, pid, CUShort(8191))
    End Sub

    ''' <summary>
    ''' Writes bytes offset+1 and offset+2, where a transport stream packet header keeps its 13-bit
    ''' PID after the sync byte. The array must therefore have at least offset+3 bytes.
    ''' </summary>
    Private Sub WritePid(ByRef bytes As Byte(), offset As Integer, pid As UShort, nullPid As UShort)
        ' And binds tighter than Or, so the value is (pid And &HE000) Or (nullPid And &H1FFF). For
        ' pid &H0100 and nullPid 8191 that gives 0 Or &H1FFF = &H1FFF, which is written as &H1F
        ' then &HFF.
        Dim value As UShort = CUShort(pid And 57344 Or nullPid And 8191)
        bytes(offset + 1) = CByte(value >> 8)
        bytes(offset + 2) = CByte(value And 255)
    End Sub

End Class

Public Class StyledTabControl : Inherits TabControl
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Handles only the message whose LParam carries a TabAdjustRect. The rectangle is copied
        ' out, widened or shifted, and copied back before the base handler sees the message.
        If m.Msg = 4904 Then
            Dim rect As Captvty.Functions.TabAdjustRect = DirectCast(m.GetLParam(GetType(Captvty.Functions.TabAdjustRect)), Captvty.Functions.TabAdjustRect)
            ' Windows versions with a major number above 5 get 2 extra pixels at the bottom.
            If Environment.OSVersion.Version.Major > 5 Then
                rect.Bottom += 2
            End If
            rect.Left -= 2
            If Not Application.RenderWithVisualStyles Then
                ' Without visual styles the right edge is pushed out one more pixel.
                rect.Right += 1
            End If
            ' True frees the old structure contents at the pointer before the edited rectangle
            ' overwrites it.
            Marshal.StructureToPtr(rect, m.LParam, True)
        End If
        MyBase.WndProc(m)
    End Sub

End Class

''' <summary>
''' One row in a PlayerButtonPanel. Paint and click code cast Parent to PlayerButtonPanel, so the
''' button fails if it is placed in any other container.
''' </summary>
Public NotInheritable Class PlayerButton : Inherits Button
    Public Sub New(kind As Captvty.Player.SourceKind)
        _player = New Captvty.Player(kind)
    End Sub

    Public Sub New(name As String)
        _player = New Captvty.Player(name)
    End Sub

    Protected Friend Function GetPlayerMode() As Captvty.Player.SourceKind
        Return _player.GetKind()
    End Function

    Private ReadOnly _player As Captvty.Player
    Private _lineHeight, _halfFontSize As Integer
    Private _boldFont As Font

    ''' <summary>
    ''' Size and style are set here rather than in the constructor because they need a handle and a
    ''' parent. Parent.Width throws if the button has no parent when its handle is created.
    ''' </summary>
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Using g As Graphics = CreateGraphics()
            ' Height of one line of text in the button font; OnPaint places the second text line
            ' this far below the first.
            _lineHeight = TextRenderer.MeasureText(g, StringTable.GetString(-352569710), Font).Height
        End Using
        _halfFontSize = CInt(Font.SizeInPoints / 2.0F)
        FlatStyle = FlatStyle.Flat
        Width = Parent.Width
        Using g As Graphics = CreateGraphics()
            ' Height grows with vertical DPI: at 96 DPI it is 96/3 + 10 = 42 pixels.
            Height = CInt(g.DpiY / 3.0F + 10.0F)
        End Using
        Margin = New Padding(0)
    End Sub

    Private _isHovered As Boolean
    Private _isSelected As Boolean
    ''' <summary>
    ''' Chooses one of three gradients. Hover wins only on an unselected button, and the selected
    ''' gradient shows only while the parent panel contains focus. Otherwise a white gradient is
    ''' drawn.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(SystemColors.Window)

        If _isHovered AndAlso Not _isSelected Then
            Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, Color.FromArgb(255, 248, 225), Color.FromArgb(255, 232, 166), 90.0F)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        ElseIf _isSelected AndAlso DirectCast(Parent, PlayerButtonPanel).ContainsFocus Then
            Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, Color.FromArgb(251, 246, 91), Color.FromArgb(240, 193, 20), 90.0F)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        Else
            Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, Color.White, Color.WhiteSmoke, 90.0F)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        End If
        If Focused Then
            ControlPaint.DrawFocusRectangle(e.Graphics, New Rectangle(1, 1, Width - 2, Height - 2))
        End If
        ' The button at child index 0 is drawn in bold with an extra suffix, so moving a button to
        ' the front changes how it looks.
        Dim isFirst As Boolean = Parent.Controls.GetChildIndex(Me) = 0
        If _player.IsAvailable() AndAlso _player.GetIcon() IsNot Nothing Then
            Using iconBitmap As Bitmap = _player.GetIcon().ToBitmap()
                e.Graphics.DrawImage(iconBitmap, 5, 5)
            End Using
        End If

        ' The two built-in kinds get a badge pinned 10 pixels inside the right edge, whatever the
        ' button width.
        If _player.GetKind() = Captvty.Player.SourceKind.Internal OrElse _player.GetKind() = Captvty.Player.SourceKind.SystemDefault Then
            e.Graphics.DrawImage(ImageResources.GetBuiltInBadge(), ClientRectangle.Right - ImageResources.GetBuiltInBadge().Width - 10, 5)
        End If
        Using boldFont As New Font(Font, FontStyle.Bold)
            If _player.IsAvailable() Then
                ' Text starts at DpiX/3 + 10 (42 at 96 DPI), the same formula as the button
                ' height, which leaves room for the icon drawn at (5, 5).
                TextRenderer.DrawText(e.Graphics, _player.GetDisplayName() + If(isFirst, StringTable.GetString(-352496091), String.Empty), If(isFirst, boldFont, Font), New Point(CInt(e.Graphics.DpiX / 3.0F + 10.0F), 5), ForeColor)
            Else
                ' An unavailable player shows a fixed message in bold red instead of its name.
                TextRenderer.DrawText(e.Graphics, StringTable.GetString(-352496125), boldFont, New Point(CInt(e.Graphics.DpiX / 3.0F + 10.0F), 5), Color.Firebrick)
            End If
        End Using
        TextRenderer.DrawText(e.Graphics, _player.GetKeyName(), Font, New Point(CInt(e.Graphics.DpiX / 3.0F + 10.0F), 5 + _lineHeight), SystemColors.GrayText)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        _isHovered = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _isHovered = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Selection happens on press, not on release; repeating the click steps later leaves the
        ' same state.
        PerformClick()
    End Sub

    ''' <summary>
    ''' SelectButton must run before _selectedButton is replaced, because it compares against the
    ''' old value to clear the old button's highlight.
    ''' </summary>
    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)
        _isSelected = True
        Dim panel As PlayerButtonPanel = DirectCast(Me.Parent, PlayerButtonPanel)
        panel.SelectButton(Me)
        panel._selectedButton = Me
        Invalidate()
    End Sub

    Protected Friend Sub ClearSelection()
        _isSelected = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnLocationChanged(e As EventArgs)
        MyBase.OnLocationChanged(e)
        Invalidate()
    End Sub

    Protected Friend Function GetPlayerName() As String
        Return _player.GetLocation()
    End Function

End Class

''' <summary>
''' Owns the selection: at most one child is selected at a time, tracked in _selectedButton, which
''' PlayerButton sets directly after calling SelectButton.
''' </summary>
Public NotInheritable Class PlayerButtonPanel : Inherits FlowLayoutPanel
    Protected Friend _selectedButton As PlayerButton

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' Clears only the previously selected button; it does not record the new one, and the caller
    ''' assigns _selectedButton.
    ''' </summary>
    Protected Friend Sub SelectButton(button As PlayerButton)
        If _selectedButton IsNot Nothing AndAlso _selectedButton IsNot button Then
            _selectedButton.ClearSelection()
        End If
    End Sub

    Protected Friend Sub BringSelectedToFront()
        ' Nothing is done when no button is selected.
        If _selectedButton Is Nothing Then Return
        ' Child index 0 is the button drawn in bold as the first entry, and SavePlayerList writes
        ' it to slot 0.
        Controls.SetChildIndex(_selectedButton, 0)
        _selectedButton.Focus()
    End Sub

    Protected Friend Sub MoveSelectedUp()
        If _selectedButton IsNot Nothing Then
            Dim index As Integer = Controls.GetChildIndex(_selectedButton)
            ' The first button cannot move up and the last cannot move down; those cases do
            ' nothing. Focus goes back to the moved button after each move.
            If index <> 0 Then
                Controls.SetChildIndex(_selectedButton, index - 1)
                _selectedButton.Focus()
            End If
        End If
    End Sub

    Protected Friend Sub MoveSelectedDown()
        If _selectedButton IsNot Nothing Then
            Dim index As Integer = Controls.GetChildIndex(_selectedButton)
            If index <> Controls.Count - 1 Then
                Controls.SetChildIndex(_selectedButton, index + 1)
                _selectedButton.Focus()
            End If
        End If
    End Sub

    Protected Friend Sub RemoveSelected()
        If _selectedButton IsNot Nothing Then
            ' Only Custom players can be removed; built-in kinds stay and the user gets a warning
            ' instead.
            If _selectedButton.GetPlayerMode() = Captvty.Player.SourceKind.Custom Then
                Controls.Remove(_selectedButton)
                _selectedButton.Dispose()
                _selectedButton = Nothing
            Else
                MessageBox.Show(StringTable.GetString(-352496257), Application.ProductName,
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    Protected Friend Sub AddPlayerFromFile()
        Using dialog As New OpenFileDialog()
            dialog.DereferenceLinks = True
            'dialog.Filter = StringTable.GetString(-352496540) ' Stand-in: its text is no filter (.NET rejects it), so all files are listed.
            ' The dialog opens at the root of the drive that holds the system folder.
            dialog.InitialDirectory = Path.GetPathRoot(Environment.GetFolderPath(Environment.SpecialFolder.System) & Path.DirectorySeparatorChar) ' Mono's system folder is "", which GetPathRoot rejects; with the separator it is the root.

            ' AndAlso keeps the confirmation from running when the dialog is cancelled.
            If dialog.ShowDialog() = DialogResult.OK AndAlso ConfirmPlayerFile(dialog.FileName) Then
                Controls.Add(New PlayerButton(dialog.FileName))
            End If
        End Using
    End Sub

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        ResizeChildren()
    End Sub

    Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
        MyBase.OnControlRemoved(e)
        ResizeChildren()
    End Sub

    ''' <summary>
    ''' Keeps every row as wide as the panel. It runs on add, remove and resize, so a button created
    ''' at another width is stretched.
    ''' </summary>
    Private Sub ResizeChildren()
        For Each child As Control In Controls
            child.Width = ClientSize.Width
        Next
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' Taking focus on hover makes ContainsFocus true, which OnPaint needs to draw the selected
        ' gradient.
        Focus()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ResizeChildren()
    End Sub

    Private Function ConfirmPlayerFile(fileName As String) As Boolean
        ' Prefers the name stored in the file's version resource over the name on disk, so a
        ' renamed executable still matches its known name.
        Dim originalName As String = If(Not String.IsNullOrEmpty(FileVersionInfo.GetVersionInfo(fileName).OriginalFilename), FileVersionInfo.GetVersionInfo(fileName).OriginalFilename, Path.GetFileName(fileName))
        ' Files already in KnownPlayerFiles are accepted without a prompt. For any other file the
        ' user is warned, and No is the default button. Only an explicit No rejects the file.
        If Not Captvty.Functions.KnownPlayerFiles.ContainsKey(originalName) AndAlso
            DialogResult.No = MessageBox.Show(StringTable.GetString(-352496457) + Application.ProductName + StringTable.GetString(-352567290) + New String(CChar(Environment.NewLine), 2) + StringTable.GetString(-352496389) + Environment.NewLine + StringTable.GetString(-352496436) + Environment.NewLine + StringTable.GetString(-352495842) + Environment.NewLine + StringTable.GetString(-352495772) + Environment.NewLine + StringTable.GetString(-352495800) + New String(CChar(Environment.NewLine), 2) + StringTable.GetString(-352495721) + New String(CChar(Environment.NewLine), 2) + StringTable.GetString(-352495648) + originalName + StringTable.GetString(-352544031),
                                              Application.ProductName,
                                              MessageBoxButtons.YesNo,
                                              MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the saved list from scratch. It empties the in-memory list, writes Nothing to two
    ''' named keys and to slots 0 through 11, then writes each button under its current child index.
    ''' </summary>
    Protected Friend Sub SavePlayerList()
        AppConfig.ApplicationLog.ClearPlayers()
        Captvty.Functions.WriteIniValue(StringTable.GetString(-352486568), StringTable.GetString(-352495675), Nothing, AppConfig.SettingsFilePath)
        Captvty.Functions.WriteIniValue(StringTable.GetString(-352486568), StringTable.GetString(-352496075), Nothing, AppConfig.SettingsFilePath)
        For i As Integer = 0 To 11 Step 1
            Captvty.Functions.WriteIniValue(StringTable.GetString(-352486568), CStr(i), Nothing, AppConfig.SettingsFilePath)
        Next
        ' Iterating Controls follows child-index order, so AddPlayer receives players in the same
        ' order as the numbered slots. Every child must be a PlayerButton or the loop throws on
        ' the cast.
        For Each button As PlayerButton In Controls
            AppConfig.ApplicationLog.AddPlayer(button.GetPlayerName())
            Captvty.Functions.WriteIniValue(StringTable.GetString(-352486568), CStr(Controls.GetChildIndex(button)), button.GetPlayerName(), AppConfig.SettingsFilePath)
        Next
    End Sub

End Class

Public NotInheritable Class PlayerList
    Private ReadOnly _players As New List(Of Captvty.Player)()

    ''' <summary>
    ''' Two fixed strings map to the built-in kinds; any other string is passed on as a player
    ''' location, so custom entries are stored by path.
    ''' </summary>
    Public Sub AddPlayer(type As String)
        Select Case type
            Case StringTable.GetString(-352486893)
                _players.Add(New Captvty.Player(Captvty.Player.SourceKind.Internal))
            Case StringTable.GetString(-352486883)
                _players.Add(New Captvty.Player(Captvty.Player.SourceKind.SystemDefault))
            Case Else
                _players.Add(New Captvty.Player(type))
        End Select
    End Sub

    Public Function GetPlayer(index As Integer) As Captvty.Player
        ' Throws for an index outside the list, since it indexes the list directly.
        Return _players(index)
    End Function

    Public Sub ClearPlayers()
        _players.Clear()
    End Sub

    Public Sub EnsureDefaultPlayers()
        Dim hasInternal As Boolean
        Dim hasSystemDefault As Boolean
        For Each p As Captvty.Player In _players
            Select Case p.GetKind()
                Case Captvty.Player.SourceKind.Internal
                    hasInternal = True
                Case Captvty.Player.SourceKind.SystemDefault
                    hasSystemDefault = True
            End Select
        Next
        ' SystemDefault is inserted at 0 first and Internal after it, so when both are missing the
        ' list starts Internal, SystemDefault, then the existing entries.
        If Not hasInternal OrElse Not hasSystemDefault Then
            If Not hasSystemDefault Then _players.Insert(0, New Captvty.Player(Captvty.Player.SourceKind.SystemDefault))
            If Not hasInternal Then _players.Insert(0, New Captvty.Player(Captvty.Player.SourceKind.Internal))
        End If
    End Sub

    Public Function FindPlayers(includeAll As Boolean) As List(Of Captvty.Player)
        ' Or does not short-circuit, so IsAvailable runs on every player even when includeAll is
        ' True. FindAll returns a new list, and changes to it leave _players untouched.
        Return _players.FindAll(Function(p) p.IsAvailable() Or includeAll)
    End Function

    Public Function GetPlayers(includeAll As Boolean) As List(Of Captvty.Player)
        ' Same result as FindPlayers for the same flag.
        Return FindPlayers(includeAll)
    End Function

    Public Function bjx(includeAll As Boolean) As List(Of Captvty.Player)
        Return FindPlayers(includeAll)
    End Function

    ''' <summary>
    ''' Custom is the only kind that RemoveSelected removes, so this reports whether any entry could
    ''' be removed.
    ''' </summary>
    Public Function HasRemovablePlayer() As Boolean
        For Each p As Captvty.Player In _players
            If p.GetKind() = Captvty.Player.SourceKind.Custom Then Return True
        Next
        Return False
    End Function

End Class
