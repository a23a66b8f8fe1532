' A list-view row that drives one download through one of three downloader objects, and optionally
' an external indexing step, and shows progress in its sub-item columns. A Start*Download method
' stores the downloader, records the source kind and calls BeginDownload, which runs a new
' DownloadWorker2. The worker's DoWork picks the downloader by source kind, ProgressChanged fills
' columns 2 to 6, and RunWorkerCompleted turns the returned DownloadState into status text and
' reports to Functions.DownloadQueue. StopDownloader uses the same source kind to stop the active
' worker. StartEncoding runs an external process on a second worker and then marks the row Done.
Imports System.ComponentModel
Imports System.IO
Imports Captvty.Downloaders
Imports System.Diagnostics
''' <summary>
''' Represents a file in a Download ListView.
''' </summary>
Public NotInheritable Class DownloadListViewItem
    Inherits ListViewItem
    ''' <summary>
    ''' A plain value holder that is only stored and returned. Because it is a Structure,
    ''' GetStreamInfo hands back a copy, so changing the returned value does not change the stored
    ''' one until SetStreamInfo is called.
    ''' </summary>
    Public Structure StreamInfo
        Public Name As String
        Public Url As String
        Public Key As String
        Public Token As String
        Public Path As String
    End Structure

    Private _streamInfo As StreamInfo
    Private _encodeWorker As BackgroundWorker
    Private _encodeProcess As Process
    Private _totalBytes As Long
    Private _fileName As String
    Private _extension As String
    Private _sourceType As DownloaderKind
    Private _state As DownloadState
    Private _adobe As AdobeHTTPDynamicStreaming
    Private _apple As AppleHTTPLiveStreaming
    ''' <summary>
    ''' Passed to the worker as its second argument. HTTP starts never set it and their DoWork
    ''' branch ignores it.
    ''' </summary>
    Private _manifestUrl As String
    Private _http As FileDownloader
    ''' <summary>
    ''' Replaced on every BeginDownload. WithEvents moves the Handles bindings to the new instance,
    ''' so the handlers below only see the latest worker.
    ''' </summary>
    Private WithEvents bwDump As DownloadWorker2
    Private WithEvents bwIndexWmv As BackgroundWorker
    Private mp4dumppath As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function GetStreamInfo() As StreamInfo
        Return _streamInfo
    End Function
    Public Sub SetStreamInfo(ByVal e As StreamInfo)
        _streamInfo = e
    End Sub
    Public Function GetEncodeWorker() As BackgroundWorker
        Return _encodeWorker
    End Function
    Public Sub SetEncodeWorker(ByVal e As BackgroundWorker)
        _encodeWorker = e
    End Sub
    Public Function GetEncodeProcess() As Process
        Return _encodeProcess
    End Function
    Public Sub SetEncodeProcess(ByVal e As Process)
        _encodeProcess = e
    End Sub
    Public Function GetTotalBytes() As Long
        Return _totalBytes
    End Function
    Public Sub SetTotalBytes(ByVal e As Long)
        _totalBytes = e
    End Sub
    Public Function GetFileName() As String
        Return _fileName
    End Function
    Public Sub SetFileName(ByVal e As String)
        _fileName = e
    End Sub
    Public Function GetExtension() As String
        Return _extension
    End Function
    Public Sub SetExtension(ByVal e As String)
        _extension = e
    End Sub
    Public Function GetSourceType() As DownloaderKind
        Return _sourceType
    End Function
    Public Sub SetSourceType(ByVal e As DownloaderKind)
        _sourceType = e
    End Sub
    Public Function GetState() As DownloadState
        Return _state
    End Function
    Public Sub SetState(ByVal e As DownloadState)
        _state = e
    End Sub

    ''' <summary>
    ''' Initialize is -1, so Downloading starts at 0 and the other members count up from there.
    ''' Running is an alias with the same value as Downloading. The downloaders return these values
    ''' as the worker result.
    ''' </summary>
    Public Enum DownloadState
        Initialize = -1
        Downloading
        Paused
        Terminated
        Cancelled
        Encoding
        Resuming
        Failed
        ConnectionFailed
        WriteFailed
        ProxyFailed
        ProxyDidNotFindFragment
        FlashNotPresent
        WatchStopped
        ManifestFailed
        DRM
        DecipheringFailed
        Running = Downloading
    End Enum

    Public Enum DownloaderKind
        External
        AdobeHTTPDynamicStreaming
        HTTP
        AppleHTTPLiveStreaming
    End Enum

    ''' <summary>
    ''' Dispatches on the same source kind as DoWork. An External row, or a row whose downloader was
    ''' never set, matches no case, so nothing is stopped.
    ''' </summary>
    Protected Friend Sub StopDownloader(ByVal force As Boolean)
        Select Case GetSourceType()
            Case DownloaderKind.AdobeHTTPDynamicStreaming
                _adobe.Stop(DirectCast(bwDump, BackgroundWorker), force)
            Case DownloaderKind.AppleHTTPLiveStreaming
                _apple.StopDownload(bwDump, force)
            Case DownloaderKind.HTTP
                _http.CancelDownload(DirectCast(bwDump, BackgroundWorker), force)
        End Select
    End Sub
    Public Sub StartHttpDownload(ByVal input As FileDownloader)
        _http = input
        SetSourceType(DownloaderKind.HTTP)
        BeginDownload()
    End Sub
    Public Sub StartAppleDownload(ByVal input As AppleHTTPLiveStreaming, ByVal url As String)
        _apple = input
        _manifestUrl = url
        SetSourceType(DownloaderKind.AppleHTTPLiveStreaming)
        BeginDownload()
    End Sub
    Public Sub StartAdobeDownload(ByVal input As AdobeHTTPDynamicStreaming, ByVal url As String)
        _adobe = input
        _manifestUrl = url
        SetSourceType(DownloaderKind.AdobeHTTPDynamicStreaming)
        BeginDownload()
    End Sub
    ''' <summary>
    ''' ListView.FindForm() needs the item to already be in a ListView. The argument array is read
    ''' in DoWork with the form at index 0 and the manifest URL at index 1.
    ''' </summary>
    Public Sub BeginDownload()
        SetState(DownloadState.Downloading)
        SubItems(2).Text = "Starting"
        bwDump = New DownloadWorker2()
        bwDump.WorkerReportsProgress = True
        bwDump.WorkerSupportsCancellation = True
        bwDump.RunWorkerAsync(New Object() {ListView.FindForm(), _manifestUrl})
    End Sub

    Private Sub bwDump_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwDump.DoWork
        Functions.DownloadQueue.Refresh()
        Select Case GetSourceType()
            Case DownloaderKind.AdobeHTTPDynamicStreaming
                ' Whatever a downloader returns becomes the DownloadState that RunWorkerCompleted
                ' casts. The External kind leaves e.Result as Nothing.
                e.Result = _adobe.Download(DirectCast(sender, BackgroundWorker), DirectCast(e.Argument(0), Form), e.Argument(1))
            Case DownloaderKind.AppleHTTPLiveStreaming
                e.Result = _apple.RunDownload(sender, e.Argument(0), e.Argument(1))
            Case DownloaderKind.HTTP
                e.Result = _http.DownloadFile(DirectCast(sender, BackgroundWorker))
        End Select


    End Sub
    ''' <summary>
    ''' Progress uses a small protocol. -1 means UserState is status text. -2 means UserState is
    ''' size text. Any other value is in tenths of a percent, and UserState is then a string array
    ''' with at least seven elements, of which indices 3 to 6 are shown.
    ''' </summary>
    Private Sub bwDump_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwDump.ProgressChanged
        ' While the application is closing, the downloader is asked to stop without force and no
        ' columns are updated.
        If AppConfig.GetIsClosing() Then
            StopDownloader(False)
            Exit Sub
        End If
        If e.ProgressPercentage = -1 Then
            'update text
            SubItems(2).Text = CStr(e.UserState)
            SubItems(3).Text = String.Empty
            SubItems(4).Text = String.Empty
            SubItems(5).Text = String.Empty
            Exit Sub
        ElseIf e.ProgressPercentage = -2 Then
            'update size
            SubItems(3).Text = CStr(e.UserState)
            Exit Sub
        End If
        Dim parts As String() = CType(e.UserState, String())

        ' The value is in tenths, so 457 gives Floor(45.7) = 45 and shows "45%". Any value of 1000
        ' or more shows "?%".
        If e.ProgressPercentage >= 1000 Then
            SubItems(2).Text = "?%"
        Else
            SubItems(2).Text = CStr(Math.Floor(e.ProgressPercentage / 10)) & "%"
        End If
        SubItems(3).Text = parts(3)
        SubItems(4).Text = parts(4)
        SubItems(5).Text = parts(5)
        SubItems(6).Text = parts(6)
    End Sub

    Private Sub bwDump_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwDump.RunWorkerCompleted
        If AppConfig.GetIsClosing() Then
            Exit Sub
        End If

        ' Equals compares against the boxed result, so a Nothing result also counts as "not
        ' paused" and disables the continue button.
        If Selected AndAlso Not DownloadState.Paused.Equals(e.Result) Then
            AppHost.GetForms().GetMainForm().stripButtoncontinue.Enabled = False
        End If

        SetState(DirectCast(e.Result, DownloadState))
        Select Case GetState()
            Case DownloadState.Terminated
                SubItems(2).Text = "Done"
                SetTotalBytes(Functions.GetFileSize(GetFileName()))
                AppHost.GetForms().GetMainForm().DownloadNotifier.DownloadCompleted(GetFileName(), False, AppConfig.ConfigStore)
                Functions.DownloadQueue.ItemFinished(False)
            Case DownloadState.Paused
                ' The last progress text is wrapped, so "45%" becomes "Paused (45%)". Only Paused
                ' and Cancelled pass True to ItemFinished.
                SubItems(2).Text = "Paused (" & SubItems(2).Text & ")"
                Functions.DownloadQueue.ItemFinished(True)
            Case DownloadState.Cancelled
                SubItems(2).Text = "Cancelled ( " & SubItems(2).Text & ")"
                Functions.DownloadQueue.ItemFinished(True)
            Case DownloadState.DRM
                SubItems(2).Text = "Drm protected"
                Functions.DownloadQueue.ItemFinished(False)
            ' From here down, every failure kind is stored as Paused. Only the status text keeps
            ' the specific reason, so GetState cannot tell these failures apart afterwards.
            Case DownloadState.ConnectionFailed, DownloadState.ManifestFailed
                SetState(DownloadState.Paused)
                SubItems(2).Text = "Connection failed"
                Functions.DownloadQueue.ItemFinished(False)
            Case DownloadState.WriteFailed
                SetState(DownloadState.Paused)
                SubItems(2).Text = "Write error"
                Functions.DownloadQueue.ItemFinished(False)
            Case DownloadState.Failed
                SetState(DownloadState.Paused)
                SubItems(2).Text = "Write failed"
                Functions.DownloadQueue.ItemFinished(False)
            Case DownloadState.ProxyFailed
                SetState(DownloadState.Paused)
                SubItems(2).Text = "Proxy failed"
                Functions.DownloadQueue.ItemFinished(False)
            Case DownloadState.FlashNotPresent
                SetState(DownloadState.Paused)
                SubItems(2).Text = "Adobe Flash Player Desktop 10.3 is not installed"
                Functions.DownloadQueue.ItemFinished(False)

            Case DownloadState.ProxyDidNotFindFragment
                SetState(DownloadState.Paused)
                SubItems(2).Text = "Proxy did not found video fragment"
                Functions.DownloadQueue.ItemFinished(False)
            Case DownloadState.DecipheringFailed
                SetState(DownloadState.Paused)
                SubItems(2).Text = "Deciphering failed"
                Functions.DownloadQueue.ItemFinished(False)
        End Select
        ' These columns are cleared for every outcome, including a state that matches no case.
        ' Column 6 keeps its last value.
        SubItems(3).Text = String.Empty
        SubItems(4).Text = String.Empty
        SubItems(5).Text = String.Empty

    End Sub
    ''' <summary>
    ''' The source kind is not checked here. Each call creates a new worker, and WithEvents binds
    ''' the index handlers to it.
    ''' </summary>
    Protected Friend Sub StartEncoding()
        SubItems(2).Text = "Adding index"
        SetState(DownloadState.Encoding)
        bwIndexWmv = New BackgroundWorker()
        bwIndexWmv.RunWorkerAsync()
    End Sub

    Private Sub bwIndexWmv_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwIndexWmv.DoWork


        Dim processInfo As New ProcessStartInfo(AppConfig.StoreFolderPath4)
        ' Both paths are quoted so names with spaces survive. The second path is the input with
        ' its extension changed to .mp4.
        processInfo.Arguments = "-itags artist=test -new """ & GetFileName() & """ """ & Path.ChangeExtension(GetFileName(), ".mp4") & """"
        processInfo.CreateNoWindow = True
        processInfo.UseShellExecute = False
        Using indexProcess As New Process()
            indexProcess.StartInfo = processInfo
            indexProcess.Start()
            indexProcess.WaitForExit()
            ' Any nonzero exit code counts as failure. On failure e.Result stays Nothing.
            If indexProcess.ExitCode <> 0 Then

                ' This message box is shown from the worker thread, not the UI thread.
                MessageBox.Show("MP4BOX ERROR", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End Using
        e.Result = ".mp4"
    End Sub

    Private Sub bwIndexWmv_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwIndexWmv.RunWorkerCompleted
        ' CStr(Nothing) is an empty string, so after a failed index run the file name and
        ' extension stay unchanged. The row is still marked Done.
        If Not String.IsNullOrEmpty(CStr(e.Result)) Then
            ' For example, "show.flv" becomes "show.mp4", the extension becomes ".mp4" and column
            ' 1 shows ".MP4".
            SetFileName(Path.ChangeExtension(GetFileName(), e.Result.ToString.ToLower))
            SetExtension(e.Result.ToString.ToLower)
            SubItems(1).Text = e.Result.ToString.ToUpper
        End If


        SetState(DownloadState.Terminated)
        SubItems(2).Text = "Done"
        Functions.DownloadQueue.ItemFinished(False)
    End Sub
    ''' <summary>
    ''' Returns the stored file name, which is Nothing until SetFileName has been called.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return GetFileName()
    End Function
End Class
