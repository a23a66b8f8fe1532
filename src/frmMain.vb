' Holds the main window's controls, menu items and background workers as Friend fields, so any
' code in the same assembly can reach them. Every field is declared WithEvents, so methods of this
' class can bind to its events with a Handles clause. Assigning a new object to such a field moves
' those handlers from the old object to the new one. Option Strict On rejects implicit narrowing
' conversions and late binding throughout this file.
Option Strict On

Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The column headers below are plain fields; a ColumnHeader only shows once it is added to a
    ''' ListView's Columns collection, and its position there sets the display order.
    ''' </summary>
    Friend WithEvents lvPrograms As ProgramListView
    Friend WithEvents colProgramTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents colProgramDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colProgramDuration As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvDownloads As DownloadListView
    Friend WithEvents colDownloadName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDownloadProgress As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDownloadSpeed As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDownloadStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnClearSearch As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As FlatButton
    Friend WithEvents tabChannels As ChannelTabControl
    Friend WithEvents tabPageChannels As System.Windows.Forms.TabPage
    Friend WithEvents picLoading As System.Windows.Forms.PictureBox
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents tabPageDownloads As System.Windows.Forms.TabPage
    Friend WithEvents lnkUpdate As UpdateLink
    ''' <summary>
    ''' A BackgroundWorker runs one job at a time: calling RunWorkerAsync while IsBusy is True
    ''' throws InvalidOperationException, so each separate background task needs its own worker.
    ''' </summary>
    Friend WithEvents bgwLoadChannels As BackgroundWorker
    Friend WithEvents bgwLoadPrograms As BackgroundWorker
    Friend WithEvents colProgramChannel As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A ContextMenu holds MenuItem objects, so the ImageMenuItem fields must be added to a menu's
    ''' MenuItems collection before they appear.
    ''' </summary>
    Friend WithEvents cmnuPrograms As System.Windows.Forms.ContextMenu
    Friend WithEvents colProgramCategory As System.Windows.Forms.ColumnHeader
    Friend WithEvents colProgramSummary As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuDownload As ImageMenuItem
    Friend WithEvents mnuPlay As ImageMenuItem
    Friend WithEvents mnuCopyUrl As ImageMenuItem
    Friend WithEvents mnuRecord As ImageMenuItem
    Friend WithEvents mnuOpenFolder As ImageMenuItem
    Friend WithEvents mnuCancel As ImageMenuItem
    Friend WithEvents mnuRemove As ImageMenuItem
    Friend WithEvents mnuClearCompleted As ImageMenuItem
    Friend WithEvents mnuPause As ImageMenuItem
    Friend WithEvents mnuResume As ImageMenuItem
    Friend WithEvents mnuDetails As ImageMenuItem
    Friend WithEvents mnuWebPage As ImageMenuItem
    Friend WithEvents mnuSelectAll As ImageMenuItem
    Friend WithEvents mnuExport As ImageMenuItem
    Friend WithEvents mnuSubtitles As ImageMenuItem
    Friend WithEvents mnuThumbnail As ImageMenuItem
    Friend WithEvents mnuProperties As ImageMenuItem
    Friend WithEvents flpThumbnails As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlPreview As PreviewPanel
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents mnuSortByDate As ImageMenuItem
    Friend WithEvents mnuSortByTitle As ImageMenuItem
    Friend WithEvents mnuSortByChannel As ImageMenuItem
    Friend WithEvents mnuSortByDuration As ImageMenuItem
    Friend WithEvents cboCategories As System.Windows.Forms.ComboBox
    Friend WithEvents stsStatus As StatusBarEx
    ''' <summary>
    ''' An ImageList stores images that other controls look up by index or key through their own
    ''' ImageList property; an index past the end shows no image.
    ''' </summary>
    Friend WithEvents imlChannels As System.Windows.Forms.ImageList
    Friend WithEvents imlStatus As System.Windows.Forms.ImageList
    ''' <summary>
    ''' As with the other workers, ProgressChanged and RunWorkerCompleted are raised on the thread
    ''' that called RunWorkerAsync when that thread has a synchronization context, such as the UI
    ''' thread.
    ''' </summary>
    Friend WithEvents bgwDownload As BackgroundWorker
    Friend WithEvents bgwThumbnails As BackgroundWorker
    Friend WithEvents colDownloadFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtSearch As SearchTextBox
    Friend WithEvents mnuRetry As ImageMenuItem
    Friend WithEvents prgTotal As SegmentProgressBar
    Friend WithEvents lblSummary As System.Windows.Forms.Label
    Friend WithEvents tlpDetails As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents mnuOpenFile As ImageMenuItem
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents splDetails As System.Windows.Forms.SplitContainer

End Class
