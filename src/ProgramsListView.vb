' A list view for programs that owner-draws its first column header and sub-items, rebuilds its
' context menu on every popup, and draws a grey hint whenever AppData.SelectedChannelIndex is -1.
' Click is raised only when the selected item changes, but Enter or Space on key-up raise it
' directly. On WM_CREATE it looks up the header control's handle and subclasses it with the nested
' ListHeaderWindow, which it releases again on WM_DESTROY. Reflected notifications are routed
' through nmh to customDr, which draws the hint during the pre-paint stage.
Imports System.Runtime.InteropServices

Public NotInheritable Class ProgramsListView
Inherits ListViewBase

#Region "Constructor"
    ''' <summary>
    ''' The constructor
    ''' </summary>
    Public Sub New()
        _cm = New ContextMenu
        ' Starts enabled so Enter and Space act as a click from the first key-up.
        _cKeyEnabled = True
    End Sub
#End Region
#Region "CreateHandle"
    ''' <summary>
    ''' Creates the handle and stretches the last column over the remaining width.
    ''' </summary>
    Protected Overrides Sub CreateHandle()

        MyBase.CreateHandle()

        '   Width of first Columns(Except last column)
        Dim iColumnsExWidth As Integer = 0
        ' Sums every column but the last, so Columns must hold at least one column or the index
        ' below becomes -1. For example, client width 400 with columns of 150 and 100, a 17 pixel
        ' scrollbar and more than 96 DPI gives a last column of 400-250-17-3 = 130.
        For i = 0 To Me.Columns.Count - 2
            iColumnsExWidth += Me.Columns(i).Width
        Next

        '   Set width of last Column
        Me.Columns(Me.Columns.Count - 1).Width = Me.ClientSize.Width - iColumnsExWidth - SystemInformation.VerticalScrollBarWidth - IIf(AppConfig.ScreenDpi > 96, 3, 0)
        ' The menu is created in the constructor but attached only once the handle exists.
        Me.ContextMenu = _cm
    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' Off-screen bitmap and its Graphics, recreated together in OnResize and disposed together in
    ''' disposeBuffers.
    ''' </summary>
    Private _img As Bitmap = Nothing
    Private _g As Graphics = Nothing
    Private _rowHeight As Integer = 22

#Region "cm"
    ''' <summary>
    ''' WithEvents is needed so the Handles clause on ProgList_Popup can hook its Popup event.
    ''' </summary>
    Private WithEvents _cm As ContextMenu
#End Region

#Region "Value"
    ''' <summary>
    ''' Goes back to the home page
    ''' </summary>
    Public Shared Sub NavigateHome()
        AppHost.Current().MainForm().GetInfoProvider().ang(0, True)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub

    Private Sub ProgList_Popup(sender As Object, e As EventArgs) Handles _cm.Popup
        ' The menu is cleared and rebuilt on every popup, so item texts and default flags always
        ' reflect the current AppConfig values.
        _cm.MenuItems.Clear()
        _cm.MenuItems.Add(TextResources.aug(-352496972), Sub() AppHost.Current().MainForm().Download(False))
        ' Exactly one of this item and the Home item is the default, depending on IsAutoUpdate.
        _cm.MenuItems(0).DefaultItem = Not AppConfig.IsAutoUpdate
        If AppConfig.DownloadPreference <> 0 Then
            _cm.MenuItems.Add(TextResources.aug(-352497005), Sub() AppHost.Current().MainForm().Download(True))
        End If
        _cm.MenuItems.Add(TextResources.aug(-352551626))

        '   Home
        Dim homeText As String = TextResources.aug(-352496921) & AppConfig.ApplicationLog.bjx(False)(0).GetDescription(True).Substring(5) & TextResources.aug(-352551496)
        ' The Home text drops the first five characters of the full description of the first entry
        ' returned by bjx(False).
        Dim homeItem As New MenuItem(homeText, Sub() NavigateHome())
        homeItem.DefaultItem = AppConfig.IsAutoUpdate
        _cm.MenuItems.Add(homeItem)

        Using sme = New InfoPanelProvider
            sme.anf(Me)
            ' The provider's items are merged into this submenu before the Using block disposes
            ' the provider.
            _cm.MenuItems.Add(TextResources.aug(-352496930)).MergeMenu(sme)
        End Using
        _cm.MenuItems.Add(TextResources.aug(-352551626))

        _cm.MenuItems.Add(TextResources.aug(-352498397),
                         Sub()
                             ' Clearing the flag makes OnKeyUp ignore the next Enter or Space as a
                             ' click; that key-up then sets the flag back.
                             _cKeyEnabled = False
                             AppHost.Current().MainForm().GetStatusProvider().bmw()
                         End Sub)

        '   Copy the link
        _cm.MenuItems.Add(TextResources.aug(-352498348), Sub() copyUri())

        '   Website
        Dim mainForm As Main = CType(Me.FindForm(), Main)
        ' The form is cast to Main when the menu opens, and the lambda keeps that reference.
        _cm.MenuItems.Add(TextResources.aug(-352498187), Sub() mainForm.WatchWebsite())

        ' With nothing selected, every item is disabled, including Home and Website, which do not
        ' depend on the selection.
        If Me.SelectedItems.Count = 0 Then
            For Each mi As MenuItem In _cm.MenuItems
                mi.Enabled = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copy the identifier of the selected item to clipboard
    ''' </summary>
    Private Sub copyUri()
        Try
            ' Any failure is swallowed, such as an empty selection, which makes SelectedItems(0)
            ' throw.
            Clipboard.SetText(CType(Me.SelectedItems(0), ChannelListItem).Identifier2())
        Catch
        End Try
    End Sub
#End Region

#End Region
#Region "Functions"
    ''' <summary>
    ''' Do not allow the sort of the first column
    ''' </summary>
    ''' <param name="e">A <see cref="ColumnClickEventArgs" /> that contains the event data.</param>
    Protected Overrides Sub OnColumnClick(e As ColumnClickEventArgs)
        ' Clicks on the first column never reach the base class, so that column cannot start a
        ' sort.
        If e.Column = 0 Then Exit Sub
        MyBase.OnColumnClick(e)
        Try
            ' Keeps the selected item in view after sorting; with no selection the exception is
            ' ignored.
            Me.SelectedItems(0).EnsureVisible()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Init the image used for double buffering
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' The buffer is rebuilt only when the size changes and both sides are non-zero. For
        ' example, going from 300x200 to 300x250 replaces it, while a width of 0 keeps the old
        ' one.
        If _img Is Nothing OrElse _img.Width <> Me.Width OrElse _img.Height <> Me.Height Then
            If Me.Width <> 0 AndAlso Me.Height <> 0 Then
                disposeBuffers()
                _img = New Bitmap(Me.Width, Me.Height)
                _g = Graphics.FromImage(_img)
            End If
        End If
    End Sub

    Private _cKeyEnabled As Boolean
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)

        If _cKeyEnabled Then
            '   Enter and Space act as a click
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space Then
                ' MyBase.OnClick skips this class's OnClick override, so a key press raises Click
                ' even when the same item is still selected.
                e.SuppressKeyPress = True
                MyBase.OnClick(Nothing)
                Exit Sub
            End If
        End If
        ' Reached by any other key, or by Enter or Space while the flag was cleared from the
        ' context menu.
        _cKeyEnabled = True

        ' Every key-up not consumed as a click resets the status provider's bmi flag.
        AppHost.Current().MainForm().GetStatusProvider().bmi = False
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)

        ' Buffers are released only on explicit disposal, not from the finalizer path.
        If disposing Then disposeBuffers()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Dispose images used for double buffering
    ''' </summary>
    Private Sub disposeBuffers()
        ' The Graphics is disposed before the bitmap it draws into.
        If _g IsNot Nothing Then _g.Dispose()
        If _img IsNot Nothing Then _img.Dispose()
    End Sub

    ''' <summary>
    ''' Disables column resizing for the first column
    ''' </summary>
    ''' <param name="e">A <see cref="ColumnWidthChangingEventArgs" /> that contains the event data.</param>
    Protected Overrides Sub OnColumnWidthChanging(e As ColumnWidthChangingEventArgs)

        If e.ColumnIndex = 0 Then

            ' Cancelling and restoring the current width keeps the first column at a fixed size.
            e.Cancel = True
            e.NewWidth = Me.Columns(e.ColumnIndex).Width
        Else

            MyBase.OnColumnWidthChanging(e)
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        '   Display a text when no channel is selected
        If AppData.SelectedChannelIndex = -1 Then
            Using sf As New StringFormat
            sf.Alignment = (StringAlignment.Center)
            ' The top offset scales with the font. For example, 9 points at 96 DPI gives 9*96/33,
            ' about 26.18, which CInt makes 26.
            e.Graphics.DrawString(TextResources.aug(-352498650),
                Me.Font,
                SystemBrushes.GrayText,
                New Rectangle(ClientRectangle.Left, CInt(ClientRectangle.Top + Font.SizeInPoints * e.Graphics.DpiY / 33), ClientRectangle.Width - 1, ClientRectangle.Height - 40),
                sf)
            End Using
        End If
    End Sub

    Private _selectedProg As ChannelListItem

    ''' <summary>
    ''' Remembers the last clicked item so that clicking it again does not raise Click twice.
    ''' </summary>
    Protected Overrides Sub OnClick(e As EventArgs)

        '   Raise the click only when another item is selected
        If SelectedItems.Count AndAlso SelectedItems(0) IsNot _selectedProg Then
            ' Click on item A raises the event, a second click on A does nothing, and a click on B
            ' raises it again.
            _selectedProg = SelectedItems(0)
            MyBase.OnClick(e)
        End If
    End Sub

    Public Sub AddPaintHandler(e As PaintEventHandler)
        ' Lets outside code draw over the list by subscribing to its Paint event.
        AddHandler Me.Paint, e
    End Sub

    Public Sub RemovePaintHandler(e As PaintEventHandler)
        RemoveHandler Me.Paint, e
    End Sub

    Private Sub ProgList_ClickEV(sender As Object, e As PaintEventArgs)

    End Sub
#End Region
#Region "Custom draw items"
    Protected Overrides Sub OnDrawColumnHeader(e As DrawListViewColumnHeaderEventArgs)
        MyBase.OnDrawColumnHeader(e)

        If e.ColumnIndex = 0 Then
            ' Only the first header is drawn by hand, with vertically centred, padded text; the
            ' other headers use default drawing.
            e.DrawBackground()

            TextRenderer.DrawText(e.Graphics, e.Header.Text, Me.Font, e.Bounds, Me.ForeColor,
                          TextFormatFlags.VerticalCenter Or TextFormatFlags.LeftAndRightPadding)
            Exit Sub
        End If

        e.DrawDefault = True
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawListViewItemEventArgs)
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDrawSubItem(e As DrawListViewSubItemEventArgs)
        MyBase.OnDrawSubItem(e)

        Dim progItem As ChannelListItem = e.Item

        '   Draw the item icon at the right of the first column
        If AppConfig.StartupState.anu() AndAlso e.ColumnIndex = 0 Then
            e.DrawBackground()
            Try
                ' The icon is right-aligned inside the first cell. For example, a right edge of
                ' 120 and a 16 pixel image put it at x = 104; a missing image key or image list is
                ' ignored.
                e.Graphics.DrawImage(Me.SmallImageList.Images(progItem.ImageKey),
                                         New Rectangle(New Point(e.Bounds.Right - Me.SmallImageList.ImageSize.Width, e.Bounds.Top), Me.SmallImageList.ImageSize))
            Catch
            End Try

            '   Draw the text of items that have a parent
        ElseIf progItem.HasParent() AndAlso e.ColumnIndex > 0 Then
            Select Case e.ColumnIndex
                Case 1
                    ' The width is the whole item width minus the first column, so the text spans
                    ' every later column. For example, 500 - 150 = 350; columns after 1 are not
                    ' drawn separately for such items.
                    Dim rc = New Rectangle(e.Bounds.Left, e.Bounds.Top, progItem.GetBounds(ItemBoundsPortion.Entire).Width - Me.Columns(0).Width, e.Bounds.Height)
                    Dim clr As Color = Me.ForeColor
                    ' Selection colours are painted by hand only on legacy Windows or without
                    ' visual styles; otherwise the text is drawn on the existing background.
                    If AppConfig.IsLegacyWindows Or Not Application.RenderWithVisualStyles Then
                        If (e.ItemState And ListViewItemStates.Focused) <> 0 Then
                            e.Graphics.FillRectangle(SystemBrushes.Highlight, rc)
                            clr = SystemColors.HighlightText
                        ElseIf SelectedIndices.Count > 0 AndAlso SelectedIndices(0) = e.ItemIndex Then
                            e.Graphics.FillRectangle(SystemBrushes.Control, rc)
                        Else
                            e.Graphics.FillRectangle(SystemBrushes.Window, rc)
                        End If
                    End If

                    ' Shows Target2 and falls back to Source2 when Target2 is Nothing.
                    TextRenderer.DrawText(e.Graphics,
                                          If(progItem.Target2() Is Nothing, progItem.Source2(), progItem.Target2()),
                                          Me.Font, rc, clr,
                                          TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or
                                          TextFormatFlags.VerticalCenter Or TextFormatFlags.LeftAndRightPadding)
            End Select
        Else

            e.DrawDefault = True
        End If
    End Sub
#End Region
#Region "Empty Text"
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        ' The base procedure runs first, so the header already exists when WM_CREATE is handled
        ' here.
        MyBase.WndProc(msg)

        Select Case msg.Msg

            '   WM_CREATE
            Case &H1
                Dim hHeader As IntPtr = IntPtr.Zero
                Try
                    '   LVM_GETHEADER
                    hHeader = Functions.cgs(MyBase.Handle, &H101FUI, IntPtr.Zero, IntPtr.Zero)
                Catch
                Finally
                    ' Runs in Finally so the header is handled even when the lookup throws;
                    ' hHeader then stays Zero and no handle is assigned.
                    If _headerWindow Is Nothing OrElse _headerWindow.Handle <> hHeader Then
                        If _headerWindow IsNot Nothing Then
                            ' An existing wrapper is detached and reused for the new header handle
                            ' instead of being replaced.
                            _headerWindow.ReleaseHandle()
                        Else
                            _headerWindow = New ListHeaderWindow(Me)
                        End If
                        If hHeader <> IntPtr.Zero Then _headerWindow.AssignHandle(hHeader)
                    End If
                End Try

            '   WM_HSCROLL, WM_VSCROLL
            Case &H114, &H115
                ' Scrolling moves focus to the list.
                MyBase.Focus()

            '   WM_DESTROY
            Case &H2
                ' Detaching here stops the wrapper from subclassing a destroyed header; the next
                ' WM_CREATE attaches it again.
                If _headerWindow IsNot Nothing Then _headerWindow.ReleaseHandle()
                _headerWindow = Nothing

            '   OCM_NOTIFY
            Case &H204E
                nmh(msg)
        End Select
    End Sub
    Private _headerWindow As ListHeaderWindow

    Private Sub nmh(ByRef msg As Message)
        ' Only the notification code -12 is handled; every other reflected notification is left as
        ' the base procedure handled it.
        Select Case (CType(msg.GetLParam(GetType(NativeMessages.ik)), NativeMessages.ik)).bfo
            '   NM_CUSTOMDRAW
            Case -12
                customDr(msg)
        End Select
    End Sub

    Private Sub customDr(ByRef msg As Message)

        Dim item As NativeMessages.it = CType(msg.GetLParam(GetType(NativeMessages.it)), NativeMessages.it)
        Select Case item.bgq.bfg

            '   Pre Paint
            Case 1
                ' Draws straight onto the device context carried in the custom-draw data, during
                ' the pre-paint stage only.
                Using g As Graphics = Graphics.FromHdc(item.bgq.bfh)
                    ' The top of the hint is the value from GetHeaderHeight() plus one font height.
                    Dim rec As Rectangle = Rectangle.FromLTRB(ClientRectangle.Left, _headerWindow.GetHeaderHeight() + FontHeight, ClientRectangle.Right, ClientRectangle.Bottom)

                    If AppData.SelectedChannelIndex = -1 Then
                        TextRenderer.DrawText(g,
                                              TextResources.aug(-352498650),
                                              Font,
                                              rec,
                                              Color.FromArgb(109, 109, 109),
                                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordBreak)
                    End If
                End Using
        End Select
    End Sub

#End Region
#Region "MyClasses"
    Partial Private NotInheritable Class ListHeaderWindow

        Inherits NativeWindow

        ''' <summary>
        ''' The owning list, passed to awt in the WM_SETCURSOR check.
        ''' </summary>
        Private ReadOnly _lstView As ListView

        Private _row As Integer

        Private _column As Integer

        Private _clickPoint As Point

        Private _movePoint As Point

        <DllImport("user32.dll", EntryPoint:="GetMessagePos")>
        Private Shared Function GetMessagePos() As Integer
        End Function

        Public Sub New(lstView As ListView)
            _lstView = lstView
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            Select Case m.Msg
                '   WM_MOUSEMOVE
                Case &H200
                    ' lParam packs the cursor position, and the Point(Int32) constructor takes X
                    ' from the low word and Y from the high word.
                    _clickPoint = New Point(m.LParam.ToInt32())
                '   WM_SETCURSOR
                Case &H20
                    ' When the last mouse X is at most 10 pixels past the Y of the point awt
                    ' returns for column 0, the message is answered with 1 and never reaches the
                    ' base procedure, so the header cannot set its own cursor there.
                    If _clickPoint.X <= NativeMessages.awt(_lstView, 0).Y + 10 Then
                        m.Result = New System.IntPtr(1)
                        Return
                    End If
                '   WM_SIZE
                Case &H5
                    ' Width is the low word and height the high word. For example, &H001801F4
                    ' gives 500 by 24.
                    Dim width As UShort = CUShort(m.LParam.ToInt32() And &HFFFF)
                    Dim height As UShort = CUShort((m.LParam.ToInt32() >> 16) And &HFFFF)

                    Me.SetHeaderSize(CInt(width), CInt(height))
                '   WM_PAINT
                Case &HF
                    Dim updateRect As NativeMessages.id = Nothing
                    ' SetHeaderSize runs only when there is a non-empty area to update.
                    If NativeMessages.awu(m.HWnd, updateRect, False) <> 0 Then
                        ' The four fields are read as left, top, right and bottom, so an update
                        ' area of (0,0,300,24) passes 300 by 24.
                        Dim r = Rectangle.FromLTRB(updateRect.bef, updateRect.beg, updateRect.beh, updateRect.bei)

                        Me.SetHeaderSize(r.Width, r.Height)
                    End If
            End Select

            ' Every message except the intercepted WM_SETCURSOR still reaches the header's own
            ' procedure.
            MyBase.WndProc(m)
        End Sub
    End Class
#End Region

End Class
