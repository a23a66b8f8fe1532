''' <summary>
''' The conversion tab's controls.
''' </summary>
Partial Public Class Main

    Private Sub addLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles addLink.LinkClicked
        Using dialog As New OpenFileDialog With {.Multiselect = True, .InitialDirectory = AppConfig.AppVersion}
            If dialog.ShowDialog(Me) = DialogResult.OK Then transcodeListView.AddFiles(dialog.FileNames, True)
        End Using
    End Sub

    ''' <summary>
    ''' Takes the selected files that are not being worked on out of the list.
    ''' </summary>
    Private Sub removeLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles removeLink.LinkClicked
        For Each item As TranscodeListViewItem In transcodeListView.SelectedItems.Cast(Of TranscodeListViewItem)().ToList()
            If Not item.IsBusy Then transcodeListView.Items.Remove(item)
        Next
    End Sub

    Private Sub toMp4Link_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles toMp4Link.LinkClicked
        transcodeListView.SetContainerFormat(ContainerFormatMapper.ContainerFormat.MPEG4)
    End Sub

    Private Sub toMkvLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles toMkvLink.LinkClicked
        transcodeListView.SetContainerFormat(ContainerFormatMapper.ContainerFormat.Matroska)
    End Sub

    ''' <summary>
    ''' Merges the selected files, in the list's order, into one file.
    ''' </summary>
    Private Sub mergeLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles mergeLink.LinkClicked
        Dim paths As List(Of String) = transcodeListView.Items.Cast(Of TranscodeListViewItem)().Where(Function(item) item.Selected).Select(Function(item) item.FilePath).ToList()
        If paths.Count > 1 Then transcodeListView.ExportFileList(paths)
    End Sub

    Private Sub mpeg2TsFixLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles mpeg2TsFixLink.LinkClicked
        transcodeListView.StartSelectedItems()
    End Sub

    Private Sub mpeg4FixLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles mpeg4FixLink.LinkClicked
        transcodeListView.StopSelectedItems()
    End Sub

End Class
