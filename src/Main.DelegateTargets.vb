Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The targets of the main window's delegates, and the requests to download or watch the selected
''' programme.
''' </summary>
Partial Public Class Main

#Region "Delegate targets"

    ''' <summary>
    ''' Puts a programme in the place of the row at index.
    ''' </summary>
    Private Sub ReplaceRow(index As Integer, item As ChannelListItem)
        programsListView.Items(index) = item
    End Sub

    ''' <summary>
    ''' Ends a request on a programme's row, with a message when there is one.
    ''' </summary>
    Private Sub EndRequest(item As ChannelListItem, message As String)
        UseWaitCursor = False
        If item IsNot Nothing Then item.ForeColor = programsListView.ForeColor
        If message IsNot Nothing Then ShowMessage(message, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Adds a download run by an external program to the downloads list, or updates the row that
    ''' already has this output file. The process id is kept as the row's total bytes, where the
    ''' list looks for it to stop the program.
    ''' </summary>
    Private Sub AddOrAttachDownload(channel As UInt32, title As String, pid As Integer, file As String, state As DownloadListViewItem.DownloadState, item As ChannelListItem)
        Dim row As DownloadListViewItem = FindDownload(file)
        If row Is Nothing Then
            row = New DownloadListViewItem()
            row.SetFileName(file)
            row.SetExtension(Path.GetExtension(If(file, String.Empty)).TrimStart("."c))
            row.SetSourceType(DownloadListViewItem.DownloaderKind.External)
            row.Text = If(title, Path.GetFileNameWithoutExtension(If(file, String.Empty)))
            row.SubItems.AddRange(New String() {row.GetExtension().ToUpper(), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
            downloadsListView.Items.Add(row)
        ElseIf title IsNot Nothing Then
            row.Text = title
        End If
        row.SetTotalBytes(pid)
        row.SetState(state)
        row.SubItems(2).Text = state.ToString()
    End Sub

    Private Sub SetDownloadStreamInfo(id As Long, info As DownloadListViewItem.StreamInfo)
        Dim row As DownloadListViewItem = FindProcessDownload(id)
        If row IsNot Nothing Then row.SetStreamInfo(info)
    End Sub

    ''' <summary>
    ''' The state of the download of this file, or -1 when the list has none.
    ''' </summary>
    Private Function GetDownloadState(file As String) As Short
        Dim row As DownloadListViewItem = FindDownload(file)
        Return If(row Is Nothing, -1S, CShort(row.GetState()))
    End Function

    ''' <summary>
    ''' The program of a download ended.
    ''' </summary>
    Private Sub EndProcessDownload(id As Long)
        Dim row As DownloadListViewItem = FindProcessDownload(id)
        If row IsNot Nothing Then
            row.SetState(DownloadListViewItem.DownloadState.Terminated)
            row.SubItems(2).Text = "Done"
        End If
    End Sub

    Private Sub RemoveDownload(item As DownloadListViewItem)
        downloadsListView.Items.Remove(item)
    End Sub

    ''' <summary>
    ''' The selection of the programme list changed: its summary is shown.
    ''' </summary>
    Private Sub ShowSelectedSummary()
        If programsListView.SelectedItems.Count > 0 Then
            summaryTab.LoadItem(DirectCast(programsListView.SelectedItems(0), ChannelListItem), categories.SelectedIndex, False)
        End If
    End Sub

    Private Sub SetDownloadProgress(id As Long, value As Integer)
        Dim row As DownloadListViewItem = FindProcessDownload(id)
        If row IsNot Nothing Then row.SubItems(2).Text = CStr(value) & "%"
    End Sub

    ''' <summary>
    ''' The on-screen caption of a programme being watched.
    ''' </summary>
    Private Function NewCaption(title As String, text As String, process As DumpProcess) As Form
        Return New CaptionForm(text, title, process)
    End Function

    Private Sub cuh()
        mainTabControl.Refresh()
    End Sub

    ''' <summary>
    ''' Moves the sort marker from one column of the programme list to another.
    ''' </summary>
    Private Sub MoveSortMarker(oldColumn As Integer, newColumn As Integer)
        If oldColumn >= 0 AndAlso oldColumn < programsListView.Columns.Count Then
            programsListView.Columns(oldColumn).Text = programsListView.Columns(oldColumn).Text.TrimEnd(" "c, ChrW(&H25B2), ChrW(&H25BC))
        End If
        If newColumn >= 0 AndAlso newColumn < programsListView.Columns.Count Then
            programsListView.Columns(newColumn).Text &= " " & If(programsListView.Sorting = SortOrder.Ascending, ChrW(&H25B2), ChrW(&H25BC))
        End If
    End Sub

    Private Function FindDownload(file As String) As DownloadListViewItem
        For Each row As DownloadListViewItem In downloadsListView.Items
            If String.Equals(row.GetFileName(), file, StringComparison.OrdinalIgnoreCase) Then Return row
        Next
        Return Nothing
    End Function

    Private Function FindProcessDownload(id As Long) As DownloadListViewItem
        For Each row As DownloadListViewItem In downloadsListView.Items
            If row.GetSourceType() = DownloadListViewItem.DownloaderKind.External AndAlso row.GetTotalBytes() = id Then Return row
        Next
        Return Nothing
    End Function

#End Region

#Region "External programs"

    ''' <summary>
    ''' Shows what the program of a download writes to its error output in its row: the
    ''' percentage when the line has one, else the line, and the size it tells.
    ''' </summary>
    Friend Sub externalDumpExeErrorOutputHandler(sender As Object, e As DataReceivedEventArgs)
        If String.IsNullOrEmpty(e.Data) OrElse AppConfig.GetIsClosing() OrElse Not IsHandleCreated Then Return
        Dim id As Integer = DirectCast(sender, DumpProcess).Id
        Dim percent As Match = Regex.Match(e.Data, "([0-9]+(?:\.[0-9]+)?)%")
        Dim size As Match = Regex.Match(e.Data, "([0-9]+(?:\.[0-9]+)?) ?([kKMG]i?B)\b")
        Dim text As String = If(percent.Success, percent.Groups(1).Value & "%", e.Data.Trim())
        BeginInvoke(New SimpleCallback(Sub()
                                           Dim row As DownloadListViewItem = FindProcessDownload(id)
                                           If row Is Nothing Then Return
                                           row.SubItems(2).Text = text
                                           If size.Success Then row.SubItems(3).Text = size.Groups(1).Value & " " & size.Groups(2).Value
                                       End Sub))
    End Sub

    ''' <summary>
    ''' The program of a download ended: its row tells how, and a finished file goes on to the
    ''' conversion list as the settings ask.
    ''' </summary>
    Friend Sub externalDumpExeExitHandler(sender As Object, e As EventArgs)
        If AppConfig.GetIsClosing() OrElse Not IsHandleCreated Then Return
        Dim dumper As DumpProcess = DirectCast(sender, DumpProcess)
        Dim id As Integer = dumper.Id
        Dim succeeded As Boolean = dumper.ExitCode = 0
        Dim killed As Boolean = Functions.KilledProcessPIDs.Contains(id)
        BeginInvoke(New SimpleCallback(Sub()
                                           Dim row As DownloadListViewItem = FindProcessDownload(id)
                                           Functions.DownloadQueue.ItemFinished(killed)
                                           If row Is Nothing Then Return
                                           If killed Then
                                               row.SetState(DownloadListViewItem.DownloadState.Cancelled)
                                           ElseIf succeeded Then
                                               row.SetState(DownloadListViewItem.DownloadState.Terminated)
                                               row.SetTotalBytes(Functions.GetFileSize(row.GetFileName()))
                                               row.SubItems(6).Text = Functions.FormatUFS(row.GetTotalBytes())
                                               DownloadNotifier.DownloadCompleted(row.GetFileName(), False, AppConfig.ConfigStore)
                                           Else
                                               row.SetState(DownloadListViewItem.DownloadState.Failed)
                                           End If
                                           row.SubItems(2).Text = If(succeeded AndAlso Not killed, "Done", row.GetState().ToString())
                                       End Sub))
    End Sub

#End Region

#Region "Download and watch"

    ''' <summary>
    ''' Downloads the selected programme; with prompt, the quality is asked for.
    ''' </summary>
    Friend Sub Download(prompt As Boolean)
        StartDownloadRequest(Functions.DownloadMode.Download, 0, prompt)
    End Sub

    ''' <summary>
    ''' Watches the selected programme with the player at playerIndex of the player list.
    ''' </summary>
    Friend Sub WatchWith(playerIndex As Integer, userRequested As Boolean)
        StartDownloadRequest(Functions.DownloadMode.WatchExternal, playerIndex, userRequested)
    End Sub

    ''' <summary>
    ''' Opens the web page of the selected programme.
    ''' </summary>
    Friend Sub WatchWebsite()
        If programsListView.SelectedItems.Count > 0 Then
            Functions.ejn(DirectCast(programsListView.SelectedItems(0), ChannelListItem).Identifier2)
        End If
    End Sub

    Private Sub StartDownloadRequest(mode As Functions.DownloadMode, playerIndex As Integer, userRequested As Boolean)
        If programsListView.SelectedItems.Count = 0 Then Return
        Dim item As ChannelListItem = DirectCast(programsListView.SelectedItems(0), ChannelListItem)
        item.ForeColor = SystemColors.GrayText
        UseWaitCursor = True
        Dim worker As New DownloadRowControl(playerIndex)
        AddHandler worker.DoWork, AddressOf ProcessDownloadRequest
        AddHandler worker.RunWorkerCompleted, AddressOf DownloadRequestCompleted
        worker.RunWorkerAsync(New Object() {CStr(CInt(AppConfig.DownloadPreference)), item, mode, userRequested})
    End Sub

    ''' <summary>
    ''' A request that found a stream the program downloads itself gives a downloader: it becomes
    ''' a row of the downloads list and starts.
    ''' </summary>
    Private Sub DownloadRequestCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        UseWaitCursor = False
        If e.Error IsNot Nothing Then
            ShowMessage(My.Resources.main_downloads_fail & " " & e.Error.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim result As List(Of Object) = TryCast(e.Result, List(Of Object))
        If result Is Nothing Then
            Dim item As ChannelListItem = TryCast(e.Result, ChannelListItem)
            If item IsNot Nothing Then item.ForeColor = programsListView.ForeColor
            Return
        End If
        Dim kind As DownloadListViewItem.DownloaderKind = DirectCast(result(0), DownloadListViewItem.DownloaderKind)
        Dim programme As ChannelListItem = DirectCast(result(2), ChannelListItem)
        Dim file As String = CStr(result(3))
        programme.ForeColor = programsListView.ForeColor
        Dim row As New DownloadListViewItem()
        row.SetFileName(file)
        row.SetExtension(Path.GetExtension(file).TrimStart("."c))
        row.Text = Path.GetFileNameWithoutExtension(file)
        row.SubItems.AddRange(New String() {row.GetExtension().ToUpper(), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
        downloadsListView.Items.Add(row)
        mainTabControl.SelectedTab = downloadsTab
        Select Case kind
            Case DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming
                row.StartAdobeDownload(DirectCast(result(1), Downloaders.AdobeHTTPDynamicStreaming), programme.Identifier2)
            Case DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming
                row.StartAppleDownload(DirectCast(result(1), Downloaders.AppleHTTPLiveStreaming), programme.Identifier2)
        End Select
    End Sub

    ''' <summary>
    ''' The stream addresses of a programme. Its address is a stream the program reads itself
    ''' (an HLS playlist or an HDS or Smooth Streaming manifest) or a page: a page is handed to
    ''' the stream providers. Of the streams they find, the quality prompt (videoSku) picks one
    ''' when there are several; it goes to the slot of the program that reads it: httpuri for the
    ''' stream dump tool, metadataurl for the RTMP tool, drmuri for a manifest or the converter.
    ''' </summary>
    Private Sub getUrls(item As ChannelListItem, qsid As Integer, ByRef httpuri As String, ByRef drmuri As String, ByRef metadataurl As String, ByRef tracklang As String,
                        segments As Dictionary(Of String, Integer), mode As Integer, userRequested As Boolean, autodub As Boolean)
        Dim address As String = item.Identifier2
        If String.IsNullOrEmpty(address) Then Return
        If IsStreamAddress(address) Then
            drmuri = address
            Return
        End If
        Dim pageUri As Uri = Nothing
        If Not Uri.TryCreate(address, UriKind.Absolute, pageUri) Then Return
        Dim sources As New List(Of ImageSource)
        For Each found As StreamProviderSelector.FoundFileCommandLine In StreamProviderSelector.FindStreams(pageUri)
            Dim tool As String = If(found.GetKind() = DownloadListViewItem.DownloaderKind.External AndAlso found.GetStartInfo() IsNot Nothing, found.GetStartInfo().FileName, AppConfig.StoreFolderPath3)
            sources.Add(New ImageSource With {.Name = found.GetName(), .Description = found.GetExtension(), .Path = found.GetUrl(), .Source = tool})
        Next
        If sources.Count = 0 Then Return
        Dim chosen As String = sources(0).Path
        If sources.Count > 1 Then
            chosen = CStr(Invoke(videoSku, New Object() {chosen, item.Created2, sources, item, userRequested}))
            If chosen Is Nothing Then Return
        End If
        Dim source As ImageSource = sources.First(Function(s) s.Path = chosen)
        If source.Source = AppConfig.StoreFolderPath1 Then
            httpuri = source.Path
        ElseIf source.Source = AppConfig.StoreFolderPath2 Then
            metadataurl = source.Path
        Else
            drmuri = source.Path
        End If
    End Sub

    Private Shared Function IsStreamAddress(address As String) As Boolean
        Dim path As String = address.Split("?"c)(0).ToLowerInvariant()
        Return path.EndsWith(".m3u8") OrElse path.EndsWith(".f4m") OrElse path.EndsWith(".ism/manifest")
    End Function

    ''' <summary>
    ''' The name of a programme's file, under the downloads folder: the custom format of the
    ''' settings when it is on ([Title], # for the category number), else the title with the date.
    ''' </summary>
    Friend Function makeSanitizedOutputFilename(title As String, text As String, channel As Integer, subIndex As Integer, airDate As Date, exactDate As Boolean, withDate As Boolean) As String
        Dim name As String = If(String.IsNullOrEmpty(title), text, title)
        If AppConfig.IsRegistered AndAlso Not String.IsNullOrEmpty(AppConfig.LastMessage) Then
            name = AppConfig.LastMessage.Replace("[Title]", name).Replace("#", CStr(subIndex + 1)).Replace("[EpisodeID]", String.Empty).Replace("[Resolution]", String.Empty).Replace("[p]", String.Empty)
            Return Functions.SanitizeFilenameFormat(name, True)
        End If
        If withDate AndAlso airDate <> Date.MinValue Then
            name &= " - " & airDate.ToString(If(exactDate, "yyyy-MM-dd HH.mm", "yyyy-MM-dd"), Globalization.CultureInfo.InvariantCulture)
        End If
        Return Functions.cgy(name)
    End Function

#End Region

End Class
