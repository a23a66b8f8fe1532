''' <summary>
''' Special ListView for displaying items being downloaded.
''' </summary>
Public NotInheritable Class DownloadsListView
    Inherits ListViewBase
    Public Sub New()
        MyBase.New()
    End Sub
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        ' Owner drawing is switched on here so the DrawColumnHeader and DrawSubItem handlers below
        ' paint the control.
        Me.OwnerDraw = True
        ' Only narrow lists are adjusted; at 760 pixels or wider the designed column widths are
        ' kept.
        If Me.Width < 760 Then
            ' Stretch the last column over the remaining client width
            With Me.Columns
                Dim lastColumnIndex As Integer = .Count - 1, columnsWidth As Integer = 0
                For i As Integer = 0 To lastColumnIndex - 1
                    columnsWidth += .Item(i).Width
                Next
                ' The width left over goes to the last column, minus a vertical scrollbar and 3
                ' extra pixels above 96 DPI; e.g. client width 700, other columns 500, scrollbar
                ' 17, DPI 96 gives 700 - 500 - 17 - 0 = 183.
                .Item(lastColumnIndex).Width = Me.ClientSize.Width - columnsWidth - SystemInformation.VerticalScrollBarWidth - IIf(AppConfig.ScreenDpi > 96, 3, 0)
            End With
        End If
    End Sub
    Private Sub DownloadsListView_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles Me.DrawColumnHeader
        e.DrawBackground()
        ' Header text uses the control's font and colour, padded on both sides and cut with an
        ' ellipsis when the column is too narrow.
        TextRenderer.DrawText(e.Graphics, e.Header.Text, Font, e.Bounds, ForeColor, TextFormatFlags.LeftAndRightPadding Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
    End Sub
    Private Sub DownloadsListView_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs) Handles Me.DrawSubItem
        Dim item As DownloadListViewItem = e.Item, percentageTxt As String = e.SubItem.Text
        ' Column index 2 is the progress column; every other column is drawn by the default
        ' renderer.
        If e.Header.Index = 2 Then
            If item.GetState() = DownloadListViewItem.DownloadState.Running AndAlso percentageTxt.Contains("%") Then
                ' Subitems with a percentage. Draw the subitem manually
                If Environment.OSVersion.Version.Major < 6 Then
                    e.Graphics.DrawRectangle(Pens.SteelBlue, New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 4, e.Bounds.Height - 3))
                    ' Val reads the leading number of the text, so "42%" in a 200-pixel cell fills
                    ' 42 * 200 / 100 - 5 = 79 pixels inside the outline.
                    e.Graphics.FillRectangle(Brushes.LightBlue, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, CInt(Val(percentageTxt) * e.Bounds.Width / 100 - 5), e.Bounds.Height - 4))
                Else
                    e.Graphics.DrawRectangle(Pens.SteelBlue, New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 5))
                    e.Graphics.FillRectangle(Brushes.LightBlue, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 3, CInt(Val(percentageTxt) * e.Bounds.Width / 100 - 5), e.Bounds.Height - 6))
                End If
                ' The percentage is drawn after the bar so the text stays on top, centred in the
                ' cell.
                TextRenderer.DrawText(e.Graphics, percentageTxt, Font, New Rectangle(e.Bounds.X + 2, e.Bounds.Y, e.Bounds.Width - 5, e.Bounds.Height),
                                      ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            ElseIf item.GetState() = DownloadListViewItem.DownloadState.Terminated Then
                ' Finished downloads get a full-width green box whatever their text; the pen and
                ' brush are disposed after each paint.
                Using termPen As New Pen(Color.FromArgb(70, 180, 74)), termBrush As New SolidBrush(Color.FromArgb(183, 230, 173))
                    If Environment.OSVersion.Version.Major < 6 Then
                        e.Graphics.DrawRectangle(termPen, New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 4, e.Bounds.Height - 3))
                        e.Graphics.FillRectangle(termBrush, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 5, e.Bounds.Height - 4))
                    Else
                        e.Graphics.DrawRectangle(termPen, New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 5))
                        e.Graphics.FillRectangle(termBrush, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 3, e.Bounds.Width - 5, e.Bounds.Height - 6))
                    End If
                End Using
                ' Unlike the running case, this text is left-aligned and shortened with an
                ' ellipsis when it does not fit.
                TextRenderer.DrawText(e.Graphics, percentageTxt, Font, New Rectangle(e.Bounds.X + 2, e.Bounds.Y, e.Bounds.Width - 5, e.Bounds.Height),
                                      ForeColor, TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter)
            Else
                ' Running items without a "%" and items in any other state fall back to default
                ' drawing.
                e.DrawDefault = True
            End If
        Else
            e.DrawDefault = True
        End If
    End Sub
    ''' <summary>
    ''' Removes every completed downloads from the listview.
    ''' </summary>
    Public Sub RemoveCompleted()
        ' Items are copied into an ArrayList first so removing entries does not change the
        ' collection being enumerated.
        For Each item As DownloadListViewItem In New ArrayList(Me.Items)
            If item.GetState() = DownloadListViewItem.DownloadState.Terminated Then item.Remove()
        Next
    End Sub
    ''' <summary>
    ''' Cancels the selected running downloads after asking for confirmation.
    ''' </summary>
    Public Sub ConfirmRemoveSelected()
        Dim confirmRes As DialogResult
        ' Requires at least one selected item, because the single-item wording reads
        ' SelectedItems(0) before the count is checked.
        Dim question = "Are you sure you want to cancel the download of '" & Me.SelectedItems(0).Text & "'?"
        Dim buttonText = "Cancel the download"
        Dim deleteButtonText = "Cancel and delete the local file"
        If Me.SelectedItems.Count > 1 Then
            question = "Are you sure you want to cancel those downloads?"
            buttonText = "Cancel their download"
            deleteButtonText = "Cancel and delete the local file"
        End If
            If Me.SelectedItems.Count > 1 Then
                confirmRes = MessageBox.Show("Are you sure you want to cancel the selected downloads?" & New String(Environment.NewLine, 2) & "The local files need to be deleted to correctly cancel their download." & New String(Environment.NewLine, 2) & "OK to yes, Cancel to Cancel.", Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
            Else
                confirmRes = MessageBox.Show("The file '" & Me.SelectedItems(0).Text & "' will be deleted." & New String(Environment.NewLine, 2) & "Are you sure you want to cancel the selected download?" & New String(Environment.NewLine, 2) & "OK to yes, Cancel to Cancel.", Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
            End If
            ' Only Cancel aborts; Yes stops and deletes local files, No stops while keeping them,
            ' and Cancel is the default button.
            If confirmRes = DialogResult.Cancel Then Exit Sub
        ' Items that are not running are skipped entirely and stay in the list.
        For Each si As DownloadListViewItem In Me.SelectedItems
            If si.GetState() = DownloadListViewItem.DownloadState.Running Then
                ' These three source kinds are stopped through the item's own downloader; any
                ' other kind is treated as an external process.
                If si.GetSourceType() = DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming OrElse si.GetSourceType() = DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming OrElse si.GetSourceType() = DownloadListViewItem.DownloaderKind.HTTP Then
                    If confirmRes = DialogResult.Yes Then
                        ' Deleting local file
                        si.StopDownloader(True)
                        Try
                            IO.File.Delete(si.GetFileName())
                            ' Replace swaps every ".ext" occurrence in the path, so "show.mp4"
                            ' with extension "mp4" becomes "show.log"; if deleting the main file
                            ' throws, the log deletion in the same Try is not attempted.
                            IO.File.Delete(si.GetFileName().Replace("." & si.GetExtension(), ".log"))
                        Catch
                        End Try
                        ' Each companion file has its own Try so a failure on one does not stop
                        ' the rest from being deleted.
                        Try
                            IO.File.Delete(si.GetFileName().Replace("." & si.GetExtension(), ".pc"))
                        Catch
                        End Try
                        Try
                            IO.File.Delete(si.GetFileName().Replace("." & si.GetExtension(), ".sha1"))
                        Catch
                        End Try
                        Me.Items.Remove(si)
                    Else
                        si.StopDownloader(False)
                    End If
                Else ' Not an HTTP download
                    Dim killedProc As Process = Nothing
                    Try
                        ' The value returned by GetTotalBytes is used as the process ID; a missing
                        ' or already exited process makes this throw, leaving killedProc as
                        ' Nothing.
                        Dim downloadProc As Process = Process.GetProcessById(CInt(si.GetTotalBytes()))
                        downloadProc.Kill()
                        killedProc = downloadProc
                    Catch ex As Exception
                    End Try
                    ' The ID is recorded whether or not the kill succeeded.
                    Functions.KilledProcessPIDs.Add(si.GetTotalBytes())
                    If confirmRes = DialogResult.Yes Then
                        ' Waits until a successfully killed process has exited before its files
                        ' are deleted.
                        If killedProc IsNot Nothing Then
                            Try
                                killedProc.WaitForExit()
                            Catch ex As Exception
                            End Try
                        End If
                        ' Deleting local files
                        Try
                            IO.File.Delete(si.GetFileName())
                            IO.File.Delete(si.GetFileName().Replace("." & si.GetExtension(), ".log"))
                        Catch
                        End Try
                        ' Only the Yes branch removes the row and reloads the playlist queue; with
                        ' No the killed process's item stays listed.
                        Me.Items.Remove(si)
                        Functions.Playlist.ReloadQueue(True)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes the selected items that are not running, optionally deleting their local files.
    ''' </summary>
    Public Sub DeleteSelectedFiles(deleteLocalFiles As Boolean)
        For Each si As DownloadListViewItem In Me.SelectedItems
            If si.GetState() <> DownloadListViewItem.DownloadState.Running Then
                If deleteLocalFiles Then
                    ' Files go to the recycle bin unless Shift is held when this runs, in which
                    ' case they are deleted permanently.
                    Dim fileAction As FileIO.RecycleOption = FileIO.RecycleOption.SendToRecycleBin
                    If (Control.ModifierKeys And Keys.Shift) <> 0 Then fileAction = FileIO.RecycleOption.DeletePermanently
                    Try
                        ' On Windows NT the Visual Basic file-system API shows all dialogs for the
                        ' main file, so the user can cancel there; other platforms delete
                        ' directly.
                        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then IO.File.Delete(si.GetFileName()) Else AppHost.Computer.FileSystem.DeleteFile(si.GetFileName(), FileIO.UIOption.AllDialogs, fileAction)
                        ' Only "flv" downloads have a companion ".bin" file removed, and its
                        ' failure is ignored.
                        If si.GetExtension() = "flv" Then
                            Try
                                If Environment.OSVersion.Platform <> PlatformID.Win32NT Then IO.File.Delete(IO.Path.ChangeExtension(si.GetFileName(), ".bin")) Else AppHost.Computer.FileSystem.DeleteFile(IO.Path.ChangeExtension(si.GetFileName(), ".bin"), FileIO.UIOption.OnlyErrorDialogs, fileAction)
                            Catch
                            End Try
                        End If
                        Try
                            ' A ".cc" file beside the download is removed for every extension,
                            ' with failures ignored.
                            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then IO.File.Delete(IO.Path.ChangeExtension(si.GetFileName(), ".cc")) Else AppHost.Computer.FileSystem.DeleteFile(IO.Path.ChangeExtension(si.GetFileName(), ".cc"), FileIO.UIOption.OnlyErrorDialogs, fileAction)
                        Catch
                        End Try
                    Catch ex As OperationCanceledException
                        ' Cancelling the delete dialog skips this item, leaving it in the list;
                        ' any other failure is swallowed and the item is still removed.
                        Continue For
                    Catch
                    End Try
                End If
                si.Remove()
            End If
        Next
    End Sub
End Class
