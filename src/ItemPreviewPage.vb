' Shows a preview of one list item on a tab page: a wrapped bold title, an accent-coloured divider
' and shadow, an optional thumbnail, a channel/date/duration line and a scrollable body text, or a
' help screen before any item is loaded. LoadItem fills the fields at once from the list item,
' repaints with a waiting marker and starts a BackgroundWorker; LoadDetails calls FetchDetails to
' scrape the channel's page or JSON and to download the thumbnail, then marshals the results to
' the UI thread. LoadDetailsCompleted writes the date and title back into the list item,
' re-enables the main form's buttons and can save a text file. Scrolling works in whole lines
' through scrollOffset, which ScrollContent changes for the wheel, the arrow keys and the scroll
' buttons. ScrollContent and the mouse handlers read layout values that only OnPaint computes, so
' they depend on an earlier paint.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public NotInheritable Class ItemPreviewPage
    Inherits TabPage

    ''' <summary>
    ''' Pixel height of one text line, measured once the handle exists; it is the unit in which
    ''' scrollOffset moves the body text.
    ''' </summary>
    Private lineHeight As Integer
    ''' <summary>
    ''' The item passed to the latest LoadItem call; the Pinned2 check and CopyIdentifier read it.
    ''' </summary>
    Private currentItem As ChannelListItem
    Private accentColor As Color
    Private isInitialized As Boolean
    Private isWaiting As Boolean
    Private thumbnail As Bitmap
    ''' <summary>
    ''' Thumbnail width divided by height; the thumbnail is drawn 160 px wide and 160 / aspect tall,
    ''' so 1.6 gives 100 px.
    ''' </summary>
    Private thumbnailAspect As Single
    ''' <summary>
    ''' Taken from the item's Length2; OnPaint shows ChannelLabels(channelIndex - 1), 7 makes the
    ''' genre replace the duration text, and 0 leaves the context menu empty.
    ''' </summary>
    Private channelIndex As Integer
    Private itemTitle As String
    Private dateText As String
    Private isDateExact As Boolean
    Private itemDate As DateTime
    Private itemGenre As String
    Private durationText As String
    Private summary As String
    Private description As String
    Private notes As String
    ''' <summary>
    ''' Rebuilt during each paint and moved down band by band; after the paint it holds the top of
    ''' the body text area, which ScrollContent reads.
    ''' </summary>
    Private textTop As Integer
    Private textSize As Size
    Private textBottom As Integer
    ''' <summary>
    ''' Number of lines scrolled, zero or negative: each step down subtracts one, and ScrollContent
    ''' only adds one while the value is below zero.
    ''' </summary>
    Private scrollOffset As Integer
    ''' <summary>
    ''' Set when any load worker completes; SaveItemToFile starts a load with saving requested when
    ''' it is still False.
    ''' </summary>
    Public IsLoaded As Boolean
    Private loadWorker As BackgroundWorker
    ''' <summary>
    ''' The most recently started worker; results from any other worker are dropped, so quick
    ''' reselection cannot overwrite the newer item with older data.
    ''' </summary>
    Private lastWorker As BackgroundWorker
    ''' <summary>
    ''' The two scroll button rectangles are set only in paints where the text overflows;
    ''' OnMouseDown hit-tests against them.
    ''' </summary>
    Private scrollUpBounds, scrollDownBounds, hoverBounds, zoomBounds As Rectangle
    ''' <summary>
    ''' While True, the page is painted dimmed, scrolling is refused and the context menu stays
    ''' empty.
    ''' </summary>
    Private isOverlayVisible As Boolean
    ''' <summary>
    ''' Picks the pressed image over the hover image for a scroll button under the cursor.
    ''' </summary>
    Private isMouseDown As Boolean
    Private hasOverflow As Boolean
    ''' <summary>
    ''' Repeats a held scroll button every 100 ms; CreateHandle sets its SynchronizingObject to this
    ''' page, so Elapsed runs on the UI thread.
    ''' </summary>
    Private WithEvents _tmrScroll As New Timers.Timer(100)
    ''' <summary>
    ''' +1 for the up button, -1 for the down button, 0 for a press anywhere else; the timer reuses
    ''' it on each tick.
    ''' </summary>
    Private scrollDirection As Integer
    Private currentRow As Integer
    ''' <summary>
    ''' Its items are cleared and rebuilt in ContextPreviewPopup each time it opens.
    ''' </summary>
    Private WithEvents _cm As New Windows.Forms.ContextMenu

    <DllImport("user32.dll", EntryPoint:="LoadCursor")>
    Private Shared Function LoadCursor(ByVal hInstance As Integer, ByVal cursorName As Integer) As IntPtr
    End Function

    Public Sub New()
        ' Attaching the menu here lets right-clicks raise the Popup event that fills it.
        Me.ContextMenu = _cm
    End Sub

    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        ' UserPaint with AllPaintingInWmPaint sends all drawing, background included, through
        ' OnPaint, and double buffering avoids flicker from the frequent Refresh calls made on
        ' mouse moves.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' Measures a sample string in the current font to get the line height used for scrolling.
        lineHeight = TextRenderer.MeasureText(StringTable.GetString(-352569710), Me.Font).Height
        ' Without this the timer would raise Elapsed on a pool thread, and ScrollContent's Refresh
        ' would touch the control off the UI thread.
        _tmrScroll.SynchronizingObject = Me
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        'nothing loaded yet: show the help text
        If Not isInitialized Then
            ' The headline joins two table strings around the application's product name.
            Dim headline As String = StringTable.GetString(-352498587) + Application.ProductName + StringTable.GetString(-352567290)
            Dim helpKeyboardShortcut As String = StringTable.GetString(-352498593)
            Dim helpText As String = StringTable.GetString(-352498458)

            ' Uses 9 pt when DpiX / 3 is at least 40, meaning 120 DPI and up, else 11 pt; at 96
            ' DPI, 96 / 3 = 32, so 11 pt is used.
            Dim helpFont As Font = New Font(Font.FontFamily, If(e.Graphics.DpiX / 3 >= 40, 9, 11))
            ' The result of this measurement is discarded; only the shortcut line's size drives
            ' the layout.
            TextRenderer.MeasureText(e.Graphics, headline, helpFont, New Size())
            Dim shortcutSize As Size = TextRenderer.MeasureText(e.Graphics, helpKeyboardShortcut, helpFont, New Size())
            ' Starts the help block 2.5 shortcut-line heights above the vertical centre: with a
            ' 600 px client and 16 px lines, 300 - 40 = 260.
            Dim helpTextPosition As Integer = CInt(ClientSize.Height / 2 - shortcutSize.Height * 2.5)
            TextRenderer.DrawText(e.Graphics, headline, helpFont, New Rectangle(0, helpTextPosition, ClientSize.Width, shortcutSize.Height), Color.Gray, TextFormatFlags.HorizontalCenter)
            ' The shortcut line sits two line heights below the headline, centred by its own
            ' measured width; the icons go 21 px to the left of it.
            TextRenderer.DrawText(e.Graphics, helpKeyboardShortcut, helpFont, New Rectangle(CInt(ClientSize.Width / 2 - shortcutSize.Width / 2), helpTextPosition + shortcutSize.Height * 2, shortcutSize.Width, ClientSize.Height), Color.Black, TextFormatFlags.Default)
            e.Graphics.DrawImage(ImageResources.ShortcutIcon(), CInt(ClientSize.Width / 2 - shortcutSize.Width / 2) - 21, helpTextPosition + shortcutSize.Height * 2)
            ' The second icon sits below the first icon's height plus 2 px, level with the help
            ' text drawn next.
            e.Graphics.DrawImage(ImageResources.HelpIcon(), CInt(ClientSize.Width / 2 - shortcutSize.Width / 2) - 21, helpTextPosition + shortcutSize.Height * 2 + ImageResources.ShortcutIcon().Height + 2)
            TextRenderer.DrawText(e.Graphics, helpText, helpFont, New Rectangle(CInt(ClientSize.Width / 2 - shortcutSize.Width / 2), helpTextPosition + shortcutSize.Height * 2 + ImageResources.ShortcutIcon().Height + 2, shortcutSize.Width, ClientSize.Height), Color.Black, TextFormatFlags.Default)
            helpFont.Dispose()
            ' Returning here leaves textTop, textSize, hasOverflow and the button bounds as they
            ' were, so no scrolling can start from the help screen.
            Exit Sub
        End If

        'prepare for rendering
        Dim thmbLeft As Integer = ClientRectangle.Left + 5
        ' Reset on every paint so the bands below are laid out from the top again.
        textTop = ClientRectangle.Top + 12
        Dim thmbRight As Integer = ClientRectangle.Right - 10
        Dim largeFont As Font = New Font(Font, FontStyle.Bold)
        e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
        e.Graphics.CompositingQuality = CompositingQuality.HighQuality

        ' Measures the wrapped title in the width left after the 160 px thumbnail column and a 10
        ' px gap.
        Dim headerSize As Size = TextRenderer.MeasureText(e.Graphics, Me.itemTitle, largeFont, New Size(thmbRight - 160 - 10 - thmbLeft, 0), TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.LeftAndRightPadding)
        ' Half the font's point size, converted by CInt: a 9 pt font gives 4.5, which rounds to
        ' the even number 4.
        Dim padding As Integer = CInt(Font.SizeInPoints / 2)

        'load shadow gradient
        Dim shadowGradient As LinearGradientBrush = New LinearGradientBrush(New Rectangle(thmbLeft, textTop + headerSize.Height + padding, thmbRight - thmbLeft + 1, 100), Color.FromArgb(50, Me.accentColor.R, Me.accentColor.G, Me.accentColor.B), If(Application.RenderWithVisualStyles, Color.Transparent, SystemColors.ButtonFace), 90.0F)

        'create shadow
        Try
            e.Graphics.FillRectangle(shadowGradient, thmbLeft, textTop + headerSize.Height + padding, thmbRight - thmbLeft + 1, 100)
        Finally
            shadowGradient.Dispose()
        End Try

        'render tab background sample
        Dim background As Bitmap = New Bitmap(5, 200)
        Using g As Graphics = Graphics.FromImage(background)
            If Application.RenderWithVisualStyles Then
                Dim vsr As VisualStyles.VisualStyleRenderer = New VisualStyles.VisualStyleRenderer(VisualStyles.VisualStyleElement.Tab.Body.Normal)
                vsr.DrawBackground(g, New Rectangle(0, 0, 9, 200))
            Else
                g.Clear(SystemColors.ButtonFace)
            End If

            'tab header background
            Dim headerGradient As LinearGradientBrush = New LinearGradientBrush(New Rectangle(0, textTop + headerSize.Height + padding, 4, 100), Color.FromArgb(50, Me.accentColor.R, Me.accentColor.G, Me.accentColor.B), Color.Transparent, 90.0F)
            Try
                g.FillRectangle(headerGradient, 0, textTop + headerSize.Height + padding, 4, 100)
            Finally
                headerGradient.Dispose()
            End Try
        End Using

        'render spacer line
        Using accentPen As New Pen(Me.accentColor)
            ' Divider at the bottom edge of the title, at the same height as the shadow's top
            ' edge.
            e.Graphics.DrawLine(accentPen, thmbLeft, textTop + headerSize.Height + padding, thmbRight, textTop + headerSize.Height + padding)
        End Using

        'render header
        TextRenderer.DrawText(e.Graphics, Me.itemTitle, largeFont, New Rectangle(thmbLeft, textTop, thmbRight - 160 - 10 - 10 - thmbLeft, headerSize.Height), ForeColor, TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.LeftAndRightPadding)
        largeFont.Dispose()

        ' Everything from here on is laid out below the divider.
        textTop += headerSize.Height + padding

        'render loading string
        If Me.isWaiting Then
            ' The loading notice is right-aligned in the band just below the divider while a load
            ' worker runs.
            TextRenderer.DrawText(e.Graphics, StringTable.GetString(-352497875), Font, New Rectangle(thmbLeft, textTop + padding, thmbRight - 10, headerSize.Height), SystemColors.GrayText, TextFormatFlags.Right Or TextFormatFlags.LeftAndRightPadding)
        End If

        'render thumbnail
        Dim thmbHeight As Integer = 0
        If Me.thumbnail IsNot Nothing Then
            ' With aspect 16 / 9 (about 1.78), 160 / 1.78 gives a 90 px tall thumbnail at the
            ' right edge.
            thmbHeight = CInt(160 / Me.thumbnailAspect)
            Dim thmbRect As Rectangle = New Rectangle(thmbRight - 160, textTop, 160, thmbHeight)
            e.Graphics.DrawImage(Me.thumbnail, thmbRect)
            Using accentPen As New Pen(Me.accentColor)
                e.Graphics.DrawRectangle(accentPen, thmbRect)
            End Using
        End If
        ' The channel line starts one padding below the divider, level with the thumbnail's top.
        textTop += padding

        'channel, duration and date line
        Dim labelSize As Size = TextRenderer.MeasureText(StringTable.GetString(-352497808), Font)
        ' ChannelLabels is indexed from zero while channelIndex starts at 1, so channelIndex 1
        ' shows the first label; the date follows a separator only when it is set.
        TextRenderer.DrawText(e.Graphics, AppData.ChannelLabels(Me.channelIndex - 1) + If(Me.dateText IsNot Nothing, StringTable.GetString(-352577258) + Me.dateText, Nothing), Font, New Point(thmbLeft, textTop), ForeColor, TextFormatFlags.LeftAndRightPadding)
        If Me.itemGenre IsNot Nothing AndAlso Me.channelIndex = 7 Then
            ' Writing to durationText keeps the genre in it, so BuildDescription also uses it
            ' later.
            Me.durationText = Me.itemGenre
        End If
        ' CInt(True) is -1, and -1 And 6 is 6, so the right-aligned duration ends 6 px further
        ' left when IsActive() is True, and 0 px further left otherwise.
        TextRenderer.DrawText(e.Graphics, Me.durationText, Font, New Rectangle(thmbLeft, textTop, thmbRight - 160 - thmbLeft - (CInt(AppConfig.StartupState.IsActive()) And 6), labelSize.Height), SystemColors.GrayText, TextFormatFlags.Right Or TextFormatFlags.LeftAndRightPadding)
        ' textTop now marks the top of the body text area, the value ScrollContent uses as well.
        textTop += labelSize.Height + padding * 2

        'prepare the description area
        Dim textWidth As Integer = thmbRight - 160 - 10 - ImageResources.ScrollUp().Width - 10 - thmbLeft
        ' The text is drawn into an off-screen bitmap that ends 10 px above the client bottom, so
        ' lines scrolled past either edge are clipped.
        Dim textImage As Bitmap = New Bitmap(textWidth, ClientSize.Height - textTop - 10)

        ' The fetched description is shown when there is one, otherwise the summary.
        Dim bodyText As String = Me.summary
        If Me.description IsNot Nothing Then
            bodyText = Me.description
        End If

        'prepare text rendering measurements
        Me.textSize = TextRenderer.MeasureText(e.Graphics, bodyText, Font, New Size(textImage.Width, 0), TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.LeftAndRightPadding)
        ' Bottom of the text after scrolling: with textTop 100, height 400, scrollOffset -5 and 15
        ' px lines, 100 + 400 - 75 = 425.
        Me.textBottom = Me.textTop + Me.textSize.Height - (Math.Abs(Me.scrollOffset) * Me.lineHeight)

        'dont overscroll
        If Me.scrollOffset < 0 Then
            If Me.textBottom <= ClientRectangle.Bottom - 10 - Me.lineHeight Then
                ' For example, limit 500, textBottom 455 and 15 px lines give Math.Round(45 / 15)
                ' = 3, so an offset of -5 becomes -2.
                Me.scrollOffset += Math.Round((ClientRectangle.Bottom - 10 - Me.textBottom) / Me.lineHeight)
                If Me.scrollOffset > 0 Then Me.scrollOffset = 0
            End If
        End If

        'take the background colour of the tab
        Dim backColor As Color = background.GetPixel(0, Math.Min(textTop, background.Height - 1))
        background.Dispose()
        background = Nothing

        Using bridge As Graphics = Graphics.FromImage(textImage)
            'render text
            TextRenderer.DrawText(bridge, bodyText, Font, New Rectangle(0, Me.scrollOffset * Me.lineHeight, textImage.Width, textSize.Height), ForeColor, backColor, TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.LeftAndRightPadding)
        End Using

        ' Turning the fill colour transparent lets the real tab background and shadow show around
        ' the glyphs.
        textImage.MakeTransparent(backColor)

        'copy and paste image
        e.Graphics.DrawImage(textImage, thmbLeft, textTop)

        Me.hasOverflow = False
        ' Overflow means the full text is taller than the visible area down to 10 px above the
        ' client bottom.
        If Me.textSize.Height > ClientSize.Height - Me.textTop - 10 Then 'doesn't fit
            Me.hasOverflow = True

            ' The up button sits 2 px above the vertical middle of the text area, just left of the
            ' thumbnail column; the down button mirrors it 2 px below.
            Me.scrollUpBounds = New Rectangle(thmbRight - 160 - ImageResources.ScrollUp().Width - 10, CInt(textTop + textImage.Height / 2 - ImageResources.ScrollUp().Height - 2), ImageResources.ScrollUp().Width, ImageResources.ScrollUp().Height)
            ' Hover is decided from the live cursor position, which is why OnMouseMove repaints on
            ' every move.
            If Me.scrollUpBounds.Contains(Me.PointToClient(Windows.Forms.Cursor.Position)) AndAlso Not isOverlayVisible Then
                If Me.isMouseDown Then
                    e.Graphics.DrawImage(ImageResources.ScrollUpActive(), Me.scrollUpBounds.Location)
                Else
                    e.Graphics.DrawImage(ImageResources.ScrollUpHover(), Me.scrollUpBounds.Location)
                End If
            Else
                e.Graphics.DrawImage(ImageResources.ScrollUp(), Me.scrollUpBounds.Location)
            End If

            Me.scrollDownBounds = New Rectangle(thmbRight - 160 - ImageResources.ScrollDown().Width - 10, CInt(textTop + textImage.Height / 2 + 2), ImageResources.ScrollDown().Width, ImageResources.ScrollDown().Height)
            If Me.scrollDownBounds.Contains(Me.PointToClient(Windows.Forms.Cursor.Position)) AndAlso Not isOverlayVisible Then
                If Me.isMouseDown Then
                    e.Graphics.DrawImage(ImageResources.ScrollDownActive(), Me.scrollDownBounds.Location)
                Else
                    e.Graphics.DrawImage(ImageResources.ScrollDownHover(), Me.scrollDownBounds.Location)
                End If
            Else
                e.Graphics.DrawImage(ImageResources.ScrollDown(), Me.scrollDownBounds.Location)
            End If
        End If
        textImage.Dispose()
        ' The overlay repaints the plain tab background over the whole page at half opacity,
        ' dimming what was drawn.
        If isOverlayVisible Then
            Dim TextOverlaybmp As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
            If Application.RenderWithVisualStyles Then
                Dim rndr As New VisualStyles.VisualStyleRenderer(VisualStyles.VisualStyleElement.Tab.Body.Normal)
                Using overlayGraphics As Graphics = Graphics.FromImage(TextOverlaybmp)
                    rndr.DrawBackground(overlayGraphics, Me.ClientRectangle)
                End Using
            Else
                Using overlayGraphics As Graphics = Graphics.FromImage(TextOverlaybmp)
                    overlayGraphics.Clear(SystemColors.Control)
                End Using
            End If
            Dim ColourMatrix As New ColorMatrix
            ' Matrix33 scales the alpha channel, so 0.5 draws the overlay bitmap at 50 % opacity.
            ColourMatrix.Matrix33 = 0.5F
            Dim ImageAttribs As New ImageAttributes
            ImageAttribs.SetColorMatrix(ColourMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
            e.Graphics.DrawImage(TextOverlaybmp, New Rectangle(0, 0, Me.ClientSize.Width, Me.ClientSize.Height), 0, 0, Me.ClientSize.Width, Me.ClientSize.Height, GraphicsUnit.Pixel, ImageAttribs)
            ImageAttribs.Dispose()
            TextOverlaybmp.Dispose()
        Else
            ' The accessible name follows the summary only while no overlay is shown.
            Me.AccessibleName = Me.summary
        End If
    End Sub

    ''' <summary>
    ''' Moves the text by one line in the direction of delta's sign, whatever its size, and returns
    ''' whether it moved; it relies on textTop, textSize and lineHeight from the last paint.
    ''' </summary>
    Friend Function ScrollContent(ByVal delta As Integer) As Boolean
        ' Zero, as sent by a press outside both buttons, and an open overlay both do nothing.
        If isOverlayVisible Or delta = 0 Then Return False

        Dim march As Integer = Math.Sign(delta)
        ' Scrolling down is allowed while the scrolled text still ends below the limit 10 px above
        ' the client bottom; scrolling up is allowed while the offset is below zero. With textTop
        ' 100, height 400, offset -5, 15 px lines and client bottom 440, 425 is above the limit of
        ' 430, so a further step down is refused.
        If march < 0 AndAlso Me.textTop + Me.textSize.Height - (Math.Abs(Me.scrollOffset) * Me.lineHeight) > Me.ClientRectangle.Bottom - 10 OrElse march > 0 AndAlso Me.scrollOffset < 0 Then
            'scroll appropriately
            Me.scrollOffset += march
            ' Refresh paints synchronously, so the new offset and overflow state are applied
            ' before the caller continues.
            Me.Refresh()
            Return True
        Else
            ' Reaching either end also stops the repeat timer, so a held button stops at the
            ' limit.
            Me._tmrScroll.Stop()
            Return False
        End If
    End Function

    ''' <summary>
    ''' A wheel notch forward (positive delta) scrolls one line up, and one backward scrolls one
    ''' line down.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        If Me.hasOverflow Then
            Me.ScrollContent(e.Delta)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Repaints so the scroll buttons switch between their hover and normal images.
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Set before the repaint chain so a button under the cursor is drawn in its pressed state.
        Me.isMouseDown = True

        'determine if user is pressing a scroll button
        If Me.scrollUpBounds.Contains(e.Location) Then
            'remember scroll direction
            Me.scrollDirection = 1
        ElseIf Me.scrollDownBounds.Contains(e.Location) Then
            Me.scrollDirection = -1
        Else
            ' A press outside both buttons sets the direction to 0, for which ScrollContent does
            ' nothing.
            Me.scrollDirection = 0
        End If

        'if there are hidden lines, scroll
        If Me.hasOverflow Then
            ' The first step happens at once; the 100 ms timer keeps repeating only if that step
            ' succeeded.
            If Me.ScrollContent(Me.scrollDirection) Then
                Me._tmrScroll.Start()
            Else
                Me._tmrScroll.Stop()
            End If
        End If
    End Sub

    Private Sub ScrollTimer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles _tmrScroll.Elapsed
        ' Runs on the UI thread because of the timer's SynchronizingObject.
        Me.ScrollContent(Me.scrollDirection)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Releasing the mouse ends any held scroll, takes focus so the arrow keys reach
        ' HandleArrowKeys, and repaints the buttons unpressed.
        Me._tmrScroll.Stop()
        Me.Focus()
        Me.isMouseDown = False
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Called with key events the page receives elsewhere; Down moves the text up one line (-1) and
    ''' Up moves it down (+1).
    ''' </summary>
    Protected Friend Sub HandleArrowKeys(ByVal e As PreviewKeyDownEventArgs)
        If Me.hasOverflow Then
            If e.KeyCode = Keys.Down Then
                Me.ScrollContent(-1)
            ElseIf e.KeyCode = Keys.Up Then
                Me.ScrollContent(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The main form's info panel is shown exactly when the overlay is hidden; only showing the
    ''' overlay repaints here.
    ''' </summary>
    Friend Sub SetOverlayVisible(ByVal visible As Boolean)
        isOverlayVisible = visible
        AppHost.Current().MainForm().GetInfoPanel().Visible = Not isOverlayVisible
        If isOverlayVisible Then
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Shows the list item's own values at once, then loads richer details in the background; each
    ''' call starts a new worker and makes it lastWorker, so results from earlier workers are
    ''' ignored.
    ''' </summary>
    Friend Sub LoadItem(ByVal item As ChannelListItem, ByVal selectedIndex As Integer, ByVal saveWhenDone As Boolean)
        'setup the data
        Me.currentItem = item
        ' Each new item starts unscrolled and without a thumbnail.
        Me.scrollOffset = 0
        Me.accentColor = AppData.AccentColor
        Me.channelIndex = CInt(item.Length2())
        Me.itemTitle = If(item.Target2() IsNot Nothing, item.Target2(), item.Source2())
        Me.thumbnail = Nothing
        Me.dateText = Captvty.Functions.FormatDate(item.Created2(), item.Visible2())
        Me.isDateExact = item.Visible2()
        Me.itemDate = item.Created2()
        Me.durationText = Nothing
        Me.summary = item.Genre2()
        Me.description = Nothing
        Me.itemGenre = Nothing
        Me.isInitialized = True
        ' isWaiting draws the loading notice and limits the context menu to a single disabled
        ' entry until the load completes.
        Me.isWaiting = True
        Me.Text = StringTable.GetString(-352497823)
        Me.Refresh()
        Me.loadWorker = New BackgroundWorker
        AddHandler Me.loadWorker.DoWork, AddressOf LoadDetails
        AddHandler Me.loadWorker.RunWorkerCompleted, AddressOf LoadDetailsCompleted
        Me.lastWorker = Me.loadWorker
        ' The three arguments are passed in a list and read back by position in LoadDetails: item,
        ' selected index, save flag.
        Me.loadWorker.RunWorkerAsync(New List(Of Object)(New Object() {item, selectedIndex, saveWhenDone}))
    End Sub

    ''' <summary>
    ''' Runs on the worker thread: FetchDetails may make several blocking downloads, and an
    ''' exception thrown there ends the worker with e.Error set.
    ''' </summary>
    Private Sub LoadDetails(ByVal sender As BackgroundWorker, ByVal e As DoWorkEventArgs)
        Dim details As ItemDetails = FetchDetails(CType(e.Argument(0), ChannelListItem), CInt(e.Argument(1)))
        Dim saveWhenDone As Boolean = CBool(e.Argument(2))
        Dim loadedThumbnail As Bitmap = Nothing
        Dim loadedAspect As Single = 0

        Try
            Using client As New CookieWebClient
                client.Headers.Add(HttpRequestHeader.UserAgent, StringTable.GetString(-352564900))

                ' The thumbnail is downloaded and decoded from memory with a user-agent header
                ' set.
                loadedThumbnail = CType(Image.FromStream(New IO.MemoryStream(client.DownloadData(details.ImageUrl))), Bitmap)

                ' A 1 × 1 image, or any download or decode failure caught by the empty Catch,
                ' leaves no thumbnail.
                If loadedThumbnail.Width + loadedThumbnail.Height <= 2 Then
                    loadedThumbnail = Nothing
                End If

                loadedAspect = CSng(loadedThumbnail.Width / loadedThumbnail.Height)
            End Using
        Catch
        End Try

        ' Invoke blocks the worker until the UI thread has copied the results into the fields that
        ' OnPaint reads.
        Me.Invoke(New MethodInvoker(Sub()
            ' A worker superseded by a newer LoadItem call leaves the fields alone.
            If sender IsNot Me.lastWorker Then Return
            Me.thumbnailAspect = loadedAspect
            Me.thumbnail = loadedThumbnail
            Me.itemTitle = details.Title.Trim()
            ' The date is formatted as exact when the page gave a parsed date, and otherwise
            ' follows the item's Visible2 flag.
            Me.dateText = Captvty.Functions.FormatDate(details.Date, CBool(IIf(details.HasParsedDate, True, CType(e.Argument(0), ChannelListItem).Visible2())))
            Me.isDateExact = CType(e.Argument(0), ChannelListItem).Visible2()
            Me.itemGenre = details.Genre

            ' A zero duration keeps the text cleared by LoadItem, so no duration is shown.
            If details.Duration > TimeSpan.Zero Then
                Me.durationText = StringTable.GetString(-352565367) + Captvty.Functions.FormatDuration(details.Duration)
            End If

            ' Pinned2 replaces any duration with a fixed table string.
            If currentItem.Pinned2() Then
                Me.durationText = StringTable.GetString(-352497740)
            End If
            ' Trim on Nothing throws; the empty Catch then keeps the summary from the list item's
            ' Genre2 that LoadItem set.
            Try
                Me.summary = details.Author.Trim()
            Catch
            End Try

            ' Likewise, a missing description leaves the field Nothing, so OnPaint shows the
            ' summary.
            Try
                Me.description = details.Description.Trim()
            Catch
            End Try

            If details.Notes IsNot Nothing Then
                Me.notes = details.Notes
            End If
        End Sub))

        ' Passes the item, the fetched details and the save flag on to LoadDetailsCompleted.
        e.Result = New List(Of Object)(New Object() {e.Argument(0), details, saveWhenDone})
    End Sub

    ''' <summary>
    ''' RunWorkerCompleted is raised on the UI thread that started the worker, so list items and
    ''' buttons can be changed directly.
    ''' </summary>
    Private Sub LoadDetailsCompleted(ByVal sender As BackgroundWorker, ByVal e As RunWorkerCompletedEventArgs)
        ' IsLoaded is set for stale workers too, before the lastWorker check.
        Me.IsLoaded = True
        If sender Is Me.lastWorker Then
            ' After a failed fetch the list item is not touched; the page only stops waiting and
            ' re-enables the main form's buttons.
            If e.Error IsNot Nothing Then
                Me.isWaiting = False
                Me.Refresh()
                AppHost.Current().MainForm().GetPrimaryButton().Enabled = True
                AppHost.Current().MainForm().GetStartButton().Enabled = True
                AppHost.Current().MainForm().GetChannelMenuButton().Enabled = True
                Exit Sub
            End If
            Dim item As ChannelListItem = CType(e.Result(0), ChannelListItem)
            Dim details As ItemDetails = CType(e.Result(1), ItemDetails)
            Dim saveWhenDone As Boolean = CBool(e.Result(2))
            If details.Notes IsNot Nothing Then
                ' Notes, when present, replace the item's Identifier2.
                item.Identifier2 = details.Notes
            End If

            'write the date to the list view column
            If details.Date <> DateTime.MinValue OrElse item.Length2() = 101 Then
                Me.itemDate = details.Date
                item.Created2 = details.Date

                Dim finalTime() As Char
                If details.HasParsedDate Then
                    ' Parsed dates use one format and unparsed dates another; then the first
                    ' character is upper-cased, so "monday 3" becomes "Monday 3".
                    finalTime = details.Date.ToString(AppConfig.ProfilePath, Captvty.Functions.Culture).ToCharArray()
                Else
                    finalTime = details.Date.ToString(StringTable.GetString(-352580143), Captvty.Functions.Culture).ToCharArray()
                End If
                finalTime(0) = Char.ToUpper(finalTime(0))
                Try
                    ' AndAlso binds tighter than OrElse: the column is overwritten when it is
                    ' empty, when the item is not Visible2 and the date was parsed, or when
                    ' Length2 is 101.
                    If String.IsNullOrEmpty(item.SubItems(2).Text) OrElse (Not item.Visible2() AndAlso details.HasParsedDate OrElse item.Length2() = 101) Then
                        item.SubItems(2).Text = New String(finalTime)
                    End If
                Catch ex As Exception
                    ' When the item has no third column, SubItems(2) throws and the date is
                    ' appended instead; with exactly two columns it becomes column 2.
                    item.SubItems.Add(New String(finalTime))
                End Try
            End If

            ' For Length2 48 the fetched title replaces column 1 and both title properties.
            If item.Length2() = 48 Then
                item.SubItems(1).Text = details.Title
                item.Target2 = details.Title
                item.Source2 = details.Title
            End If

            ' Keeps the item's main text equal to column 1.
            item.Text = item.SubItems(1).Text

            item.Flagged2 = True
            Me.isWaiting = False
            Me.Refresh()
            AppHost.Current().MainForm().GetPrimaryButton().Enabled = True
            AppHost.Current().MainForm().GetStartButton().Enabled = True
            AppHost.Current().MainForm().GetChannelMenuButton().Enabled = True

            If saveWhenDone Then
                ' IsLoaded is already True here, so SaveItemToFile writes the file instead of
                ' starting another load.
                Me.SaveItemToFile()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts from the list item's own values so any branch that fails, matches nothing or is
    ''' skipped returns them unchanged, then picks a fetch strategy by Length2. Exceptions outside
    ''' the local Try blocks leave this function and end the worker with an error.
    ''' </summary>
    Private Function FetchDetails(ByVal item As ChannelListItem, ByVal selectedIndex As Integer) As ItemDetails
        Dim details As ItemDetails = Nothing
        details.ImageUrl = item.Url2()
        details.Title = CStr(IIf(item.Target2() IsNot Nothing, item.Target2(), item.Source2()))
        details.Date = item.Created2()
        details.Duration = item.Duration2()
        details.Author = item.Genre2()
        details.Description = item.Owner2()

        Dim page As String
        Dim address As String
        Dim json As JObject

        Select Case item.Length2()
            ' This group runs only for items without Parent2; an empty first page exits the whole
            ' Select, so the Url2 override below is skipped too.
            Case 68, 1, 10, 11, 20
                If item.Parent2() Is Nothing Then
                    address = item.Identifier2()
                    page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    item.Identifier2 = address
                    If String.IsNullOrEmpty(page) Then Exit Select

                    ' Codes 68, 11 and 20 take the description with one pattern; the others use a
                    ' second pattern followed by two replacements.
                    If item.Length2() = 68 Or item.Length2() = 11 Or item.Length2() = 20 Then
                        details.Description = Regex.Match(page, StringTable.GetString(-352497768), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                    Else
                        Dim tmpregexmatch As String = Regex.Match(page, StringTable.GetString(-352497701), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value

                        If Not String.IsNullOrEmpty(tmpregexmatch) Then
                            details.Description = Regex.Replace(tmpregexmatch, StringTable.GetString(-352498132), StringTable.GetString(-352498148))
                            details.Description = Regex.Replace(details.Description, StringTable.GetString(-352533009), String.Empty)
                        End If
                    End If

                    If item.Length2() = 20 Then
                        Try
                            ' A failed match or parse keeps the item's own date and leaves
                            ' HasParsedDate False.
                            Dim dateString As String = Regex.Match(page, StringTable.GetString(-352498172), RegexOptions.IgnoreCase).Groups(1).Value
                            details.Date = DateTime.Parse(dateString)
                            details.HasParsedDate = True
                        Catch ex As Exception
                        End Try
                    End If

                    'sanitize for html markup
                    details.Description = WebUtility.HtmlDecode(details.Description)

                    ' page now holds only the whole match; the download's return value is
                    ' discarded, so the next check sees only whether the match was empty.
                    page = Regex.Match(page, StringTable.GetString(-352542402)).Groups(0).Value
                    Captvty.Functions.DownloadString(StringTable.GetString(-352561714) + page, Nothing, Nothing, Nothing, StringTable.GetString(-352542442), page, False, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    If String.IsNullOrEmpty(page) Then Exit Select

                    page = Regex.Match(page, StringTable.GetString(-352542463)).Groups(1).Value
                    ' A third request returns JSON; a parse failure or a non-object result throws
                    ' and ends the worker with an error.
                    page = Captvty.Functions.DownloadString(StringTable.GetString(-352498101) + page, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    json = CType(JsonConvert.DeserializeObject(page), JObject)
                    ' Codes 1 and 11 keep the list item's title; the others take the one from the
                    ' JSON.
                    If item.Length2() <> 1 AndAlso item.Length2() <> 11 Then
                        details.Title = CStr(json(StringTable.GetString(-352542665))(StringTable.GetString(-352572656)))
                    End If
                    Try
                        ' A missing key throws and is caught, and an empty array also exits,
                        ' leaving the duration and image unchanged.
                        If json(StringTable.GetString(-352542665))(StringTable.GetString(-352542685)).Count() = 0 Then
                            Exit Select
                        End If
                    Catch ex As Exception
                        Exit Select
                    End Try

                    For Each segment As JToken In json(StringTable.GetString(-352542665))(StringTable.GetString(-352542685))
                        ' Segment seconds are added to the item's own duration: 600 and 300 add 15
                        ' minutes.
                        details.Duration += TimeSpan.FromSeconds(CDbl(segment(StringTable.GetString(-352532298))))
                    Next segment

                    details.ImageUrl = CStr(json(StringTable.GetString(-352542665))(StringTable.GetString(-352529440)))
                End If

                ' The item's Url2, when set, wins over any image from the JSON.
                If item.Url2() IsNot Nothing Then
                    details.ImageUrl = item.Url2()
                End If
            Case 5
                ' This branch fetches only when the selected index is 10.
                If selectedIndex = 10 Then
                    address = item.Identifier2()
                    page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, System.Text.Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
                    item.Identifier2 = address
                    If Not String.IsNullOrEmpty(page) Then
                        details.Description = WebUtility.HtmlDecode(Regex.Match(page, StringTable.GetString(-352498028), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value)

                        Try
                            Dim jsonPlayerVarsUnparsed As String = Regex.Match(page, StringTable.GetString(-352497944)).Groups(1).Value
                            Dim jsonPlayerVars As JObject = CType(JsonConvert.DeserializeObject(Captvty.Functions.DownloadString(StringTable.GetString(-352497983) + jsonPlayerVarsUnparsed + StringTable.GetString(-352499339), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)), JObject)

                            ' TryParse sets the duration to TimeSpan.Zero when parsing fails, so
                            ' no duration is shown.
                            TimeSpan.TryParse(CStr(jsonPlayerVars(StringTable.GetString(-352573234))), Captvty.Functions.Culture, details.Duration)

                            If jsonPlayerVars.Value(Of String)(StringTable.GetString(-352530992)) IsNot Nothing Then
                                ' A relative image path is resolved against a fixed base URI.
                                details.ImageUrl = New Uri(New Uri(StringTable.GetString(-352553257)), jsonPlayerVars.Value(Of String)(StringTable.GetString(-352530992))).ToString()
                            End If

                            details.Description = CStr(jsonPlayerVars(StringTable.GetString(-352535853)))

                            Dim tsetDt As New DateTime(1970, 1, 1)
                            ' The value is read as seconds since 1970-01-01; ToLocalTime treats
                            ' that unspecified-kind date as UTC, so 86400 gives 1970-01-02 00:00
                            ' UTC in local time.
                            tsetDt = tsetDt.AddSeconds(CDbl(jsonPlayerVars(StringTable.GetString(-352531413))(StringTable.GetString(-352573230))))
                            details.Date = tsetDt.ToLocalTime()
                            details.HasParsedDate = True
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Case 12, 25
                address = item.Identifier2()
                page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, System.Text.Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
                item.Identifier2 = address
                If Not String.IsNullOrEmpty(page) Then
                    ' Both texts are trimmed so their lengths can be compared fairly.
                    Dim fullText As String = Regex.Match(page, StringTable.GetString(-352499348), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value.Trim()
                    details.Description = WebUtility.HtmlDecode(Regex.Match(page, StringTable.GetString(-352499294)).Groups(1).Value).Trim()

                    'does the page title truncate the meta title?
                    If fullText.Length > details.Description.Length Then details.Description = fullText

                    Try
                        ' The matched number is read as seconds; a failed match throws and is
                        ' ignored.
                        details.Duration = TimeSpan.FromSeconds(CDbl(Regex.Match(page, StringTable.GetString(-352499214)).Groups(1).Value))
                    Catch
                    End Try
                End If

            Case 13
                address = item.Identifier2()
                page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                item.Identifier2 = address
                If Not String.IsNullOrEmpty(page) Then
                    Dim document As HtmlAgilityPack.HtmlDocument = New HtmlAgilityPack.HtmlDocument
                    document.LoadHtml(page)

                    Dim node As HtmlAgilityPack.HtmlNode = document.DocumentNode.SelectSingleNode(StringTable.GetString(-352499259))
                    If node IsNot Nothing Then
                        ' Reads an attribute of the node; a missing attribute yields an empty
                        ' string.
                        details.Description = WebUtility.HtmlDecode(node.GetAttributeValue(StringTable.GetString(-352528313), String.Empty))
                    End If
                End If

            Case 37
                ' Builds the request from Comment2 and Title2, passing one header-like argument
                ' and 60000 in the timeout position.
                page = Captvty.Functions.DownloadString(item.Comment2() + StringTable.GetString(-352499669), Nothing, StringTable.GetString(-352499616) + item.Title2(), Nothing, Nothing, Nothing, True, Nothing, Nothing, System.Text.Encoding.UTF8, False, 60000, False, False, Nothing, Nothing)
                If Not String.IsNullOrEmpty(page) Then
                    ' Group 1 holds minutes and group 2 the description; each is used only when it
                    ' is not empty.
                    Dim noteMatch As Match = Regex.Match(page, StringTable.GetString(-352499602), RegexOptions.Singleline)
                    If Not String.IsNullOrEmpty(noteMatch.Groups(1).Value) Then
                        ' A match of "45" gives a 45 minute duration.
                        details.Duration = TimeSpan.FromMinutes(CDbl(noteMatch.Groups(1).Value))
                    End If

                    If Not String.IsNullOrEmpty(noteMatch.Groups(2).Value) Then details.Description = noteMatch.Groups(2).Value
                End If

            Case 16
                ' This branch fetches only for selected indexes above 2.
                If selectedIndex > 2 Then
                    address = item.Identifier2()
                    page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    item.Identifier2 = address
                    If Not String.IsNullOrEmpty(page) Then
                        'extract date
                        Try
                            Dim dateString As String = Regex.Match(page, StringTable.GetString(-352499552)).Groups(1).Value
                            details.Date = DateTime.Parse(dateString)
                            details.HasParsedDate = True
                        Catch ex As Exception
                        End Try

                        'extract description
                        details.Description = Regex.Match(page, StringTable.GetString(-352499556), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                    End If
                End If

            Case 18
                address = item.Identifier2()
                page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                item.Identifier2 = address
                If Not String.IsNullOrEmpty(page) Then
                    ' ExplicitCapture keeps only named groups, which are looked up by name below.
                    Dim durationMatch As Match = Regex.Match(page, StringTable.GetString(-352499503), RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    Try
                        details.Duration = TimeSpan.Parse(durationMatch.Groups(StringTable.GetString(-352532298)).Value)
                    Catch ex As Exception
                    End Try

                    ' The image URL is cut down to group 1 of a match run on itself, and becomes
                    ' empty when nothing matches.
                    details.ImageUrl = Regex.Match(details.ImageUrl, StringTable.GetString(-352498922)).Groups(1).Value
                    details.Description = WebUtility.HtmlDecode(durationMatch.Groups(StringTable.GetString(-352498940)).Value)
                End If

            Case 24
                address = item.Identifier2()
                page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                item.Identifier2 = address
                If Not String.IsNullOrEmpty(page) Then
                    Dim document As New HtmlAgilityPack.HtmlDocument
                    document.LoadHtml(page)

                    ' SelectSingleNode returns Nothing when no node matches, and InnerText then
                    ' throws, ending the worker with an error.
                    Dim innerText As String = document.DocumentNode.SelectSingleNode(StringTable.GetString(-352498826)).InnerText.Trim()
                    details.Author = innerText.Trim()
                End If

            Case 100
                address = item.Identifier2()
                page = Captvty.Functions.DownloadString(address, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                item.Identifier2 = address
                If Not String.IsNullOrEmpty(page) Then
                    Dim durationMatch As Match = Regex.Match(page, StringTable.GetString(-352498854), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    Try
                        ' Group 1 is minutes and group 2 seconds: "42" and "7" give 0:42:07.
                        details.Duration = New TimeSpan(0, CInt(durationMatch.Groups(1).Value), CInt(durationMatch.Groups(2).Value))
                    Catch
                    End Try

                    details.ImageUrl = Regex.Match(page, StringTable.GetString(-352498786), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                    details.HasParsedDate = False

                    ' The summary is used only when the match is not empty.
                    Dim summaryText As String = Regex.Match(page, StringTable.GetString(-352498712), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value.Trim()
                    If Not String.IsNullOrEmpty(summaryText) Then
                        details.Author = WebUtility.HtmlDecode(summaryText)
                    End If
                End If

            Case 101
                Try
                    ' Any failure here is ignored and leaves the item's values.
                    page = Captvty.Functions.DownloadString(item.Comment2() + StringTable.GetString(-352499151) + item.Title2() + StringTable.GetString(-352499137), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    Dim playerJson As JObject = CType(JsonConvert.DeserializeObject(page), JObject)

                    Dim extraText As String = playerJson(StringTable.GetString(-352583465))(StringTable.GetString(-352499174))(StringTable.GetString(-352538566)).ToString().Trim()
                    details.Date = DateTime.Parse(playerJson(StringTable.GetString(-352583465))(StringTable.GetString(-352499174))(StringTable.GetString(-352499195)).ToString())
                    details.HasParsedDate = True

                    If Not String.IsNullOrEmpty(extraText) Then
                        ' Extra text is appended to the item's description after a separator.
                        details.Description += StringTable.GetString(-352529583) + extraText
                    End If
                Catch
                End Try

            Case 103
                ' This branch has no Try, so a failed download or parse ends the worker with an
                ' error.
                page = Captvty.Functions.DownloadString(StringTable.GetString(-352499074) + item.Title2(), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                Dim itemJson As JObject = CType(JsonConvert.DeserializeObject(page), JObject)

                details.Author = WebUtility.HtmlDecode(CStr(itemJson(StringTable.GetString(-352498963))))
                details.Description = WebUtility.HtmlDecode(CStr(itemJson(StringTable.GetString(-352499004))))
        End Select

        Return details
    End Function

    ''' <summary>
    ''' Writes the built description to a text file. It needs a selected list item when nothing is
    ''' loaded yet, in which case it starts a load with saving requested and returns; the completion
    ''' handler calls back here.
    ''' </summary>
    Public Sub SaveItemToFile()
        'load the selected item first
        If Not Me.IsLoaded Then
            LoadItem(CType(AppHost.Current().MainForm().GetProgramsList().SelectedItems(0), ChannelListItem), AppHost.Current().MainForm().GetChannelSelector().SelectedIndex, True)
            Exit Sub
        End If

        ' The file name can contain directory parts; they are used only in the registered case
        ' below.
        Dim fileName As String = AppHost.Current().MainForm().makeSanitizedOutputFilename(Me.itemTitle, Me.summary, AppData.SelectedChannelIndex, AppHost.Current().MainForm().GetChannelSelector().SelectedIndex, Me.itemDate, Me.isDateExact, False)
        Dim content As String = BuildDescription()

        Try
            Dim channelFolder As String = Captvty.Functions.GetChannelFolderName(AppData.ChannelLabels(AppData.SelectedChannelIndex - 1))
            Dim folder As String = Nothing
            ' Only the premium case groups files by channel folder.
            If AppConfig.IsPremium Then folder = channelFolder
            ' allow user to specify subdirectories
            If AppConfig.IsRegistered AndAlso AppConfig.LastMessage.Contains(CStr(IO.Path.DirectorySeparatorChar)) Then
                folder = If(folder Is Nothing, IO.Path.GetDirectoryName(fileName), IO.Path.Combine(folder, IO.Path.GetDirectoryName(fileName)))
            End If

            If AppConfig.IsHidden Then
                Captvty.Functions.RemoveInvalidChars(folder)
                Captvty.Functions.RemoveInvalidChars(fileName)
            End If
            ' Every file ends up under the AppConfig.AppVersion path.
            folder = If(folder Is Nothing, AppConfig.AppVersion, IO.Path.Combine(AppConfig.AppVersion, folder))

            IO.Directory.CreateDirectory(folder)
            ' Only the final file name part is sanitised; the extension comes from the string
            ' table.
            IO.File.WriteAllText(IO.Path.Combine(folder, Captvty.Functions.SanitizeFileName(IO.Path.GetFileName(fileName))) + StringTable.GetString(-352500418), content)
        Catch ex As Exception
            ' Any failure, directory or write, is reported in a message box instead of being
            ' thrown.
            MessageBox.Show(StringTable.GetString(-352500443) + ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds plain text: the title underlined with one dash per character, the summary when it
    ''' adds anything, channel, date, duration, then the body text.
    ''' </summary>
    Private Function BuildDescription() As String
        ' A title of "News" is followed by a separator and "----".
        Dim result As String = Me.itemTitle + StringTable.GetString(-352565256) + New String("-"c, Me.itemTitle.Length)

        ' The summary gets its own block only when both texts exist and differ; otherwise it is
        ' used as the body below.
        If Not String.IsNullOrEmpty(Me.summary) AndAlso Not String.IsNullOrEmpty(Me.description) AndAlso Me.summary <> Me.description Then
            ' Two regex replacements, both with the same replacement string, are applied to the
            ' summary.
            result = result + StringTable.GetString(-352565256) + Regex.Replace(Regex.Replace(Me.summary, StringTable.GetString(-352500374), StringTable.GetString(-352565256)), StringTable.GetString(-352500399), StringTable.GetString(-352565256))
        End If

        ' Uses AppData.SelectedChannelIndex, not the channelIndex of the shown item.
        result = result + StringTable.GetString(-352500414) + AppData.ChannelLabels(AppData.SelectedChannelIndex - 1)

        If Not String.IsNullOrEmpty(Me.dateText) Then
            ' The date is lower-cased and one table substring is replaced inside it.
            result = result + StringTable.GetString(-352500299) + Me.dateText.ToLower().Replace(StringTable.GetString(-352566322), StringTable.GetString(-352500320))
        End If

        If Not String.IsNullOrEmpty(Me.durationText) Then
            result = result + StringTable.GetString(-352529583) + Me.durationText
        End If

        ' With neither text a fixed table string is used; with both the description is the body;
        ' with one, that one is.
        If String.IsNullOrEmpty(Me.summary) AndAlso String.IsNullOrEmpty(Me.description) Then
            result += StringTable.GetString(-352500311)
        ElseIf Not String.IsNullOrEmpty(Me.summary) AndAlso Not String.IsNullOrEmpty(Me.description) Then
            result = result + StringTable.GetString(-352582451) + Regex.Replace(Regex.Replace(Me.description, StringTable.GetString(-352500374), StringTable.GetString(-352565256)), StringTable.GetString(-352500399), StringTable.GetString(-352565256))
        Else
            Dim unalteredString As String = If(Not String.IsNullOrEmpty(Me.summary), Me.summary, Me.description)
            result = result + StringTable.GetString(-352582451) + Regex.Replace(Regex.Replace(unalteredString, StringTable.GetString(-352500374), StringTable.GetString(-352565256)), StringTable.GetString(-352500399), StringTable.GetString(-352565256))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Rebuilt each time the menu opens, so its items follow the current loading and overlay state.
    ''' </summary>
    Private Sub ContextPreviewPopup(ByVal sender As Object, ByVal e As EventArgs) Handles _cm.Popup
        Me._cm.MenuItems.Clear()
        If Not (Me.channelIndex = 0 Or Me.isOverlayVisible) Then
            If Me.isWaiting Then
                ' While loading, the menu holds one disabled entry and nothing else.
                Me._cm.MenuItems.Add(StringTable.GetString(-352500238)).Enabled = False
                Exit Sub
            End If
            Me._cm.MenuItems.Add(StringTable.GetString(-352500285), New EventHandler(AddressOf CopyDescription))
            Me._cm.MenuItems.Add(StringTable.GetString(-352498348), New EventHandler(AddressOf CopyIdentifier))
            ' Captures the form once so the third item's handler calls WatchWebsite on it.
            Dim mainForm As Captvty.Main = CType(Me.FindForm(), Captvty.Main)
            Me._cm.MenuItems.Add(StringTable.GetString(-352498187), New EventHandler(Sub(menuSender As Object, menuArgs As EventArgs) mainForm.WatchWebsite()))
        End If
    End Sub

    ''' <summary>
    ''' VB's relaxed delegate conversion lets this parameterless method back the EventHandler
    ''' created in ContextPreviewPopup.
    ''' </summary>
    Private Sub CopyDescription()
        Try
            Clipboard.SetText(BuildDescription())
        Catch
            ' copy didn't work, but we don't care
        End Try
    End Sub

    Private Sub CopyIdentifier()
        Try
            ' Copies the identifier of the item most recently passed to LoadItem.
            Clipboard.SetText(currentItem.Identifier2())
        Catch
            ' copy didn't work, but we don't care
        End Try
    End Sub

    ''' <summary>
    ''' Value type: FetchDetails starts it as Nothing, so Date is DateTime.MinValue until set, which
    ''' LoadDetailsCompleted treats as no date.
    ''' </summary>
    Private Structure ItemDetails
        Public HasError As Boolean
        Public Title As String
        Public [Date] As DateTime
        Public HasParsedDate As Boolean
        Public Duration As TimeSpan
        Public Author As String
        Public Description As String
        Public Notes As String
        Public ImageUrl As String
        Public Genre As String
    End Structure
End Class
