''' <summary>
''' The downloads tab's controls.
''' </summary>
Partial Public Class Main

    ''' <summary>
    ''' Pauses the selected downloads that run, and resumes those that are paused.
    ''' </summary>
    Private Sub pauseDownloadButton_Click(sender As Object, e As EventArgs) Handles pauseDownloadButton.Click
        For Each row As DownloadListViewItem In downloadsListView.SelectedItems
            If row.GetSourceType() = DownloadListViewItem.DownloaderKind.External Then Continue For
            If row.GetState() = DownloadListViewItem.DownloadState.Downloading Then
                row.StopDownloader(False)
            ElseIf row.GetState() = DownloadListViewItem.DownloadState.Paused Then
                row.BeginDownload()
            End If
        Next
    End Sub

    Private Sub downloadsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles downloadsListView.SelectedIndexChanged
        pauseDownloadButton.Enabled = downloadsListView.SelectedItems.Cast(Of DownloadListViewItem)().Any(
            Function(row) row.GetSourceType() <> DownloadListViewItem.DownloaderKind.External AndAlso
                (row.GetState() = DownloadListViewItem.DownloadState.Downloading OrElse row.GetState() = DownloadListViewItem.DownloadState.Paused))
    End Sub

    Private Sub clearListLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles clearListLink.LinkClicked
        downloadsListView.RemoveCompleted()
    End Sub

    Private Sub filesContextMenu_Popup(sender As Object, e As EventArgs) Handles filesContextMenu.Popup
        filesContextMenu.MenuItems.Clear()
        If downloadsListView.SelectedItems.Count = 0 Then Return
        filesContextMenu.MenuItems.Add("Cancel the download", Sub() downloadsListView.ConfirmRemoveSelected())
        filesContextMenu.MenuItems.Add("Remove from the list", Sub() downloadsListView.DeleteSelectedFiles(False))
        filesContextMenu.MenuItems.Add("Delete the files", Sub() downloadsListView.DeleteSelectedFiles(True))
    End Sub

    ''' <summary>
    ''' Moves the selected download one row up or down.
    ''' </summary>
    Private Sub upLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles upLink.LinkClicked, downLink.LinkClicked
        If downloadsListView.SelectedItems.Count <> 1 Then Return
        Dim row As ListViewItem = downloadsListView.SelectedItems(0)
        Dim index As Integer = row.Index + If(sender Is upLink, -1, 1)
        If index < 0 OrElse index >= downloadsListView.Items.Count Then Return
        downloadsListView.Items.Remove(row)
        downloadsListView.Items.Insert(index, row)
        row.Selected = True
    End Sub

    Private Sub openDownloadsLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles openDownloadsLink.LinkClicked, openDownloads2Link.LinkClicked
        If sender Is openDownloads2Link AndAlso downloadsListView.SelectedItems.Count > 0 Then
            Functions.ejn(DirectCast(downloadsListView.SelectedItems(0), DownloadListViewItem).GetFileName())
            Return
        End If
        IO.Directory.CreateDirectory(AppConfig.AppVersion)
        Functions.ejn(AppConfig.AppVersion)
    End Sub

    ''' <summary>
    ''' The free space of the disk that holds the downloads folder.
    ''' </summary>
    Private Sub freeDiskSpaceTimer_Tick(sender As Object, e As EventArgs) Handles freeDiskSpaceTimer.Tick
        Try
            Dim drive As New IO.DriveInfo(IO.Path.GetPathRoot(IO.Path.GetFullPath(AppConfig.AppVersion)))
            freeDiskSpaceLabel.Text = Functions.FormatUFS(drive.AvailableFreeSpace) & " free"
        Catch ex As Exception
            freeDiskSpaceLabel.Text = String.Empty
        End Try
    End Sub

End Class
