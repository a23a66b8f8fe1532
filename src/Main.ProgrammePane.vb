''' <summary>
''' The programme pane's controls: the summary of the selected programme, download and watch.
''' </summary>
Partial Public Class Main

    Private Sub programsListView_Click(sender As Object, e As EventArgs) Handles programsListView.Click
        ShowSelectedSummary()
    End Sub

    Private Sub saveProgramInfosButton_Click(sender As Object, e As EventArgs) Handles saveProgramInfosButton.Click
        If programsListView.SelectedItems.Count > 0 Then summaryTab.SaveItemToFile()
    End Sub

    Private Sub summaryTab_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles summaryTab.PreviewKeyDown
        summaryTab.HandleArrowKeys(e)
    End Sub

    Private Sub downloadButton_Click(sender As Object, e As EventArgs) Handles downloadButton.Click, downloadLink.LinkClicked
        Download(False)
    End Sub

    ''' <summary>
    ''' Watches with the first player; the right part of the watch button opens the players' menu.
    ''' </summary>
    Private Sub watchButton_Click(sender As Object, e As EventArgs) Handles watchButton.Click, watchLink.LinkClicked
        If sender Is watchButton AndAlso watchButton.IsRightPartPressed() Then
            watchContextMenu.Show(watchButton, New Point(0, watchButton.Height))
        Else
            WatchWith(0, True)
        End If
    End Sub

    Private Sub watchMenuLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles watchMenuLink.LinkClicked
        watchContextMenu.Show(watchMenuLink, New Point(0, watchMenuLink.Height))
    End Sub

    Private Sub watchContextMenu_Popup(sender As Object, e As EventArgs) Handles watchContextMenu.Popup
        watchContextMenu.anf(programsListView)
    End Sub

End Class
