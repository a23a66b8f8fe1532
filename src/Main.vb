Imports System.Text
Imports System.Text.RegularExpressions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose still runs even if disposing the component container
        ' throws.
        Try
            ' disposing is True only on an explicit Dispose call, not when the finalizer runs, so
            ' the contained components are released only on that path. The Nothing test skips the
            ' call when no container was ever assigned to _components.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The same flag is passed on so Form's own Dispose can release the window handle and
            ' the child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field here is Friend WithEvents, so a Handles clause anywhere in this partial
    ''' class can bind to its events. Assigning a new object to one of these fields moves those
    ''' handlers onto the new object automatically.
    ''' </summary>
    Friend WithEvents programsListView As ProgramsListView
    Friend WithEvents programsColumn1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents programsColumn2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents programsColumn3 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Keeping each ColumnHeader in its own field lets code reach a column by name rather than by
    ''' its position in the Columns collection. That position shifts whenever a column is inserted,
    ''' removed or reordered.
    ''' </summary>
    Friend WithEvents downloadsListView As DownloadsListView
    Friend WithEvents downloadsTitleColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents downloadsStatusColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents downloadsBitrateColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents downloadsEtaColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents downloadButton As System.Windows.Forms.Button
    Friend WithEvents pauseDownloadButton As System.Windows.Forms.Button
    Friend WithEvents watchButton As ProgramButtonBase
    Friend WithEvents mainTabControl As MainTabControl
    Friend WithEvents downloadsTab As System.Windows.Forms.TabPage
    Friend WithEvents loadingPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents categoriesLabel As System.Windows.Forms.Label
    Friend WithEvents aboutTab As System.Windows.Forms.TabPage
    Friend WithEvents linkLabel1 As ActionLinkLabel
    ''' <summary>
    ''' A BackgroundWorker runs its DoWork handler on a thread-pool thread. ProgressChanged and
    ''' RunWorkerCompleted come back on the UI thread when RunWorkerAsync was called from it, so
    ''' only those two handlers can touch controls directly.
    ''' </summary>
    Friend WithEvents checkVersionWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ipLookupWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents fileFormatColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents filesContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents receivedColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents fileSizeColumn As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' The declaration order of these ChannelButton fields has no effect on where the buttons
    ''' appear. Their placement follows the order in which they are added to their container's
    ''' Controls collection.
    ''' </summary>
    Friend WithEvents tf1Button As ChannelButton
    Friend WithEvents france2Button As ChannelButton
    Friend WithEvents arteButton As ChannelButton
    Friend WithEvents france5Button As ChannelButton
    Friend WithEvents m6Button As ChannelButton
    Friend WithEvents d8Button As ChannelButton
    Friend WithEvents bfmtvButton As ChannelButton
    Friend WithEvents lcpButton As ChannelButton
    Friend WithEvents gulliButton As ChannelButton
    Friend WithEvents btnD17 As ChannelButton
    Friend WithEvents iteleButton As ChannelButton
    Friend WithEvents canalPlusButton As ChannelButton
    Friend WithEvents france3Button As ChannelButton
    Friend WithEvents france4Button As ChannelButton
    Friend WithEvents franceOButton As ChannelButton
    Friend WithEvents publicSenatButton As ChannelButton
    Friend WithEvents histoireButton As ChannelButton
    ''' <summary>
    ''' A FlowLayoutPanel lays out its children in Controls order and wraps them when WrapContents
    ''' is on. Adding, removing or hiding one child therefore shifts every child placed after it.
    ''' </summary>
    Friend WithEvents horizontalButtonsPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents horizontalSplitter As HorizontalSplitContainer
    Friend WithEvents donatePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents nrj12Button As ChannelButton
    Friend WithEvents nt1Button As ChannelButton
    Friend WithEvents tmcButton As ChannelButton
    Friend WithEvents w9Button As ChannelButton
    Friend WithEvents categories As PlainComboBox
    Friend WithEvents programListNotice As ProgramListNotice
    ''' <summary>
    ''' Items in a list view refer to ImageList pictures by index or key. Removing or reordering
    ''' images in downloadsImageList or ilLvPrograms changes which picture the existing rows show.
    ''' </summary>
    Friend WithEvents downloadsImageList As System.Windows.Forms.ImageList
    Friend WithEvents ilLvPrograms As System.Windows.Forms.ImageList
    Friend WithEvents tcp1935CheckWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents proxyCheckWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents iconColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents summaryTab As ItemPreviewPage
    Friend WithEvents outreMer1ereButton As ChannelButton
    Friend WithEvents watchContextMenu As ListContextMenu
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents tableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents saveProgramInfosButton As System.Windows.Forms.Button
    Friend WithEvents tv5MondeButton As ChannelButton
    Friend WithEvents optionsButton As System.Windows.Forms.Button
    Friend WithEvents verticalSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents conversionTab As System.Windows.Forms.TabPage
    Friend WithEvents transcodeTablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents transcodeListView As TranscodeQueueListView
    Friend WithEvents transcodeColumn4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents transcodeColumn5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents transcodeColumn6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents transcodeColumn7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents transcodeColumn8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents transcodeColumn9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents panel2 As System.Windows.Forms.Panel
    Friend WithEvents equidiaButton As ChannelButton
    Friend WithEvents transcodeColumn10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents customHttpUrlOkButton As System.Windows.Forms.Button
    Friend WithEvents categoriesTablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents customProvidersComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents customProviderLabel As System.Windows.Forms.Label
    Friend WithEvents customUrlButton As ChannelButton
    Friend WithEvents customUrlTablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rtmpUrlConfigurator As CustomUrlConfigurator
    Friend WithEvents lblCustomUrlStatus As System.Windows.Forms.Label
    Friend WithEvents foundLinksPanel As DownloadPanel
    Friend WithEvents customUrlMsdlOkButton As System.Windows.Forms.Button
    Friend WithEvents downloadsTablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents openDownloadsLink As ActionLinkLabel
    Friend WithEvents commandsFlowPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents watchLink As ActionLinkLabel
    Friend WithEvents downloadLink As ActionLinkLabel
    Friend WithEvents watchMenuLink As HoverableLink
    Friend WithEvents transcodeTableFlowPanel As PaddedTexturedFlowPanel
    Friend WithEvents addLink As ActionLinkLabel
    Friend WithEvents removeLink As ActionLinkLabel
    Friend WithEvents toMp4Link As ActionLinkLabel
    Friend WithEvents toMkvLink As ActionLinkLabel
    Friend WithEvents column11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents column12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mergeLink As ActionLinkLabel
    Friend WithEvents rtbfButton As ChannelButton
    Friend WithEvents stopProgramsButton As System.Windows.Forms.Button
    Friend WithEvents tableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' A single ToolTip component holds separate text for each control, set with SetToolTip. One
    ''' instance can therefore serve many controls.
    ''' </summary>
    Friend WithEvents toolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents customProvidersInstructionsLabel As System.Windows.Forms.Label
    Friend WithEvents customProviderFlowPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents downloadsTableFlowPanel As PaddedTexturedFlowPanel
    Friend WithEvents openDownloads2Link As ActionLinkLabel
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents upLink As ActionLinkLabel
    Friend WithEvents downLink As ActionLinkLabel
    Friend WithEvents clearListLink As ActionLinkLabel
    Friend WithEvents customUrlInstructionsLabel As System.Windows.Forms.Label
    Friend WithEvents customUrlComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents customUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents customProviderTablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rtsButton As ChannelButton
    Friend WithEvents iciToutvButton As ChannelButton
    Friend WithEvents statusTab As System.Windows.Forms.TabPage
    Friend WithEvents tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents statusGridView As GridDataSource
    ''' <summary>
    ''' These DataGridViewTextBoxColumn fields show cell values as text. Their order in the grid's
    ''' Columns collection, not the order of the fields, decides which column appears first.
    ''' </summary>
    Friend WithEvents statusColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents statusColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents computerStateComboBox As AutoSizeComboBox
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents cherie25Button As ChannelButton
    Friend WithEvents rmcDecouverteButton As ChannelButton
    Friend WithEvents numero23Button As ChannelButton
    Friend WithEvents sixTerButton As ChannelButton
    Friend WithEvents lEquipe21Button As ChannelButton
    Friend WithEvents hd1Button As ChannelButton
    Friend WithEvents vTeleButton As ChannelButton
    Friend WithEvents avFormatCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents mmsHlsTablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents beinSportButton As ChannelButton
    Friend WithEvents recordingsTab As System.Windows.Forms.TabPage
    Friend WithEvents liveRecordsPanel As ChannelGrid
    Friend WithEvents tableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents noRecordsLabel As System.Windows.Forms.Label
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents label16 As System.Windows.Forms.Label
    Friend WithEvents label18 As System.Windows.Forms.Label
    Friend WithEvents label19 As System.Windows.Forms.Label
    Friend WithEvents label20 As System.Windows.Forms.Label
    Friend WithEvents label21 As System.Windows.Forms.Label
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents label15 As System.Windows.Forms.Label
    Friend WithEvents label17 As System.Windows.Forms.Label
    Friend WithEvents tableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents toolbarFlowPanel As PaddedTexturedFlowPanel
    Friend WithEvents openRecordingDirLink As ActionLinkLabel
    Friend WithEvents btnFrance24 As ChannelButton
    Friend WithEvents bfmBusinessButton As ChannelButton
    Friend WithEvents idf1Button As ChannelButton
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents label23 As System.Windows.Forms.Label
    Friend WithEvents label24 As System.Windows.Forms.Label
    Friend WithEvents label25 As System.Windows.Forms.Label
    Friend WithEvents label26 As System.Windows.Forms.Label
    Friend WithEvents epgLink As ActionLinkLabel
    Friend WithEvents recordLineRightPaddingLabel As System.Windows.Forms.Label
    Friend WithEvents label27 As System.Windows.Forms.Label
    Friend WithEvents label28 As System.Windows.Forms.Label
    Friend WithEvents label29 As System.Windows.Forms.Label
    Friend WithEvents label30 As System.Windows.Forms.Label
    Friend WithEvents mpeg2TsFixLink As ActionLinkLabel
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop. Its handler can
    ''' update freeDiskSpaceLabel without Invoke, but a slow handler holds up the whole window while
    ''' it runs.
    ''' </summary>
    Friend WithEvents freeDiskSpaceTimer As System.Windows.Forms.Timer
    Friend WithEvents freeDiskSpaceLabel As System.Windows.Forms.Label
    Friend WithEvents proxyLabel As System.Windows.Forms.Label
    Friend WithEvents lciButton As ChannelButton
    Friend WithEvents rio2016Button As ChannelButton
    Friend WithEvents franceinfoButton As ChannelButton
    Friend WithEvents label32 As System.Windows.Forms.Label
    Friend WithEvents mpeg4FixLink As ActionLinkLabel

    ''' <summary>
    ''' Unlike the designer fields, this one is Public and is built by its own field initializer.
    ''' That initializer runs before Sub New's first statement, so the object already exists when
    ''' InitializeComponent runs. Because it uses the parameterless constructor, it is not tied to
    ''' _components.
    ''' </summary>
    Public WithEvents HoverToolTip As New System.Windows.Forms.ToolTip

    ''' <summary>
    ''' It has no initializer, so it stays Nothing until something assigns it.
    ''' </summary>
    Private _downloadWorker As DownloadWorker
    ''' <summary>
    ''' Being unsigned, it can never hold a negative value. Under Visual Basic's default overflow
    ''' checking, subtracting below zero throws OverflowException instead of wrapping around.
    ''' </summary>
    Dim _retryDelay As UInt32 = 10
    ''' <summary>
    ''' The list is created empty together with the form, so it is never Nothing unless the field is
    ''' reassigned. List(Of T) does no locking of its own, so reading and writing it from several
    ''' threads at once is not supported.
    ''' </summary>
    Dim _pendingDownloads As New List(Of ChannelListItem)
    ''' <summary>
    ''' A single comparer instance is created with the form and kept for the form's whole lifetime.
    ''' </summary>
    Dim _columnSorter As New ListViewItemComparer()
    Dim _columnsSorted As Boolean = False

#Region "Delegates"

    ''' <summary>
    ''' Each delegate in this region is built by a field initializer. Visual Basic runs these after
    ''' the base Form constructor and before the first statement of Sub New. Every delegate binds to
    ''' a method of this form instance, so anything holding one keeps the form reachable.
    ''' </summary>
    Protected Friend ReloadCallback As New MessageBoxFunc(AddressOf ShowMessage)
    Protected Friend videoSku As New NameBuilder(AddressOf SelectImageSource)
    Dim _connectionHandler As New ConnectionHandler(AddressOf ReplaceRow)
    Dim _errorHandler As New ErrorHandler(AddressOf EndRequest)
    ''' <summary>
    ''' This delegate is Public, so code outside the assembly can call it. The Friend and Protected
    ''' Friend delegates nearby are reachable only within this assembly or from derived classes.
    ''' </summary>
    Public DownloadListAddOrAttachItem As New downloadListAddOrAttachItemDelegate(AddressOf AddOrAttachDownload)
    Dim _itemStatusHandler As New ItemStatusHandler(AddressOf SetDownloadStreamInfo)
    Dim _progressHandler As New ProgressHandler(AddressOf GetDownloadState)
    Dim _exitHandler As New ChannelHandler(AddressOf EndProcessDownload)
    ''' <summary>
    ''' Assigning AddressOf directly, without New, builds the same kind of delegate. Visual Basic
    ''' infers the delegate type from the declared type of the field.
    ''' </summary>
    Protected Friend DownloadListItemRemoved As DownloadListItemRemovedHandler = AddressOf RemoveDownload
    Dim _itemSelectedHandler As New ItemSelectedHandler(AddressOf ShowSelectedSummary)
    Dim _itemActionHandler As New ChannelProgressHandler(AddressOf SetDownloadProgress)
    Dim _closeHandler As New CloseHandler(AddressOf NewCaption)
#End Region

    ''' <summary>
    ''' This field is declared without WithEvents, so no Handles clause can attach to it. Any event
    ''' handlers for it have to be connected with AddHandler.
    ''' </summary>
    Private _loadWorker As System.ComponentModel.BackgroundWorker
    Protected Friend TabChanged As Callback = AddressOf cuh
    ''' <summary>
    ''' Both fields start as Nothing, not as an empty string. Code that reads them has to allow for
    ''' Nothing until they are assigned.
    ''' </summary>
    Private _selectedUrl As String
    Private _selectedFormat As String

    ''' <summary>
    ''' Restores the window from a saved colon-separated string of state and bounds, and applies it
    ''' only when those bounds overlap a screen that is attached now. If no string is stored, it
    ''' instead caps the height to fit the primary working area. A stored string that overlaps no
    ''' screen leaves everything as designed.
    ''' </summary>
    Public Sub New()

        ' MessageBoxFont follows the user's system message box font rather than the default
        ' control font, and it is assigned before InitializeComponent() is called.
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont
        InitializeComponent()
        Dim ResBuf As New StringBuilder(30)
        ' ResBuf starts with room for 30 characters, and that capacity is passed with it together
        ' with the settings file path; the text left in ResBuf is what gets tested below.
        Functions.cgs(StringTable.aug(-352518836), StringTable.aug(-352518722), Nothing, ResBuf, ResBuf.Capacity, AppConfig.SettingsFilePath)
        ' Only text matching this pattern is copied into LocalPath and parsed. Otherwise LocalPath
        ' and WindowBounds keep whatever values they already had.
        If Regex.IsMatch(ResBuf.ToString, StringTable.aug(-352518744)) Then
            ' The raw text is kept, not only the parsed Rectangle, because field 0 (the window
            ' state) is split out of it again further down.
            AppConfig.LocalPath = ResBuf.ToString

            ' Fields 1 to 4 are left, top, width and height, so "0:100:50:800:600" gives
            ' Rectangle(100, 50, 800, 600). A missing field throws on the index, and CInt throws
            ' on a non-numeric or out-of-range field, so this line relies on the regex test above
            ' having accepted the text.
            AppConfig.WindowBounds = New System.Drawing.Rectangle(CInt(AppConfig.LocalPath.Split(New Char() {":"c})(1)), CInt(AppConfig.LocalPath.Split(New Char() {":"c})(2)), CInt(AppConfig.LocalPath.Split(New Char() {":"c})(3)), CInt(AppConfig.LocalPath.Split(New Char() {":"c})(4)))
        End If
        ' Starts False, and only the screen loop below sets it.
        Dim desktopHasMainWindowScreen As Boolean
        ' Restoring depends on LocalPath having a value, not on whether the match above succeeded
        ' in this call.
        If AppConfig.LocalPath IsNot Nothing Then
            ' AllScreens lists every attached monitor, not just the primary one. A window saved on
            ' a secondary monitor is therefore restored there, as long as that monitor is still
            ' present.
            For Each aScreen As System.Windows.Forms.Screen In Screen.AllScreens
                ' Any overlap with a screen's working area counts, even a few pixels. Bounds saved
                ' on a monitor that is no longer attached match no screen, so the window keeps its
                ' designed size and default placement instead of opening out of sight.
                If aScreen.WorkingArea.IntersectsWith(AppConfig.WindowBounds) Then desktopHasMainWindowScreen = True : Exit For
            Next
            ' When this is False, the form keeps its designed WindowState and size, and Windows
            ' chooses its start position.
            If desktopHasMainWindowScreen Then
                ' Field 0 is cast straight to FormWindowState, so 0 restores Normal, 1 Minimized
                ' and 2 Maximized; nothing else here limits the value.
                Me.WindowState = CType(CInt(AppConfig.LocalPath.Split(New Char() {":"c})(0)), FormWindowState)
                ' Without Manual the form ignores Location and Windows picks the start position.
                Me.StartPosition = FormStartPosition.Manual
                ' With the example string "0:100:50:800:600", the top-left corner goes to (100,
                ' 50). Positions are in virtual-screen coordinates, so a negative X places the
                ' window on a monitor to the left of the primary one.
                Me.Location = AppConfig.WindowBounds.Location

                ' The same example gives a size of 800 by 600. The size is not clipped to the
                ' screen it overlaps, so a saved size larger than the current working area is
                ' applied as it stands.
                Me.Size = AppConfig.WindowBounds.Size
            End If
        Else
            ' This runs only when LocalPath is Nothing. Only the height is clipped, to the primary
            ' screen's working area, so the form is no taller than the desktop minus the taskbar,
            ' and the width stays as designed. A saved position that matches no screen skips both
            ' the restore and this clip.
            If SystemInformation.WorkingArea.Height < Me.Height Then Me.Height = SystemInformation.WorkingArea.Height
        End If

    End Sub

End Class
