''' <summary>
''' The recordings tab and the TV guide.
''' </summary>
Partial Public Class Main

    ''' <summary>
    ''' Opens the TV guide, or brings the open one forward.
    ''' </summary>
    Private Sub epgLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles epgLink.LinkClicked
        If _guidePage Is Nothing OrElse _guidePage.IsDisposed Then
            _guidePage = New EPGGrid()
            AddHandler _guidePage.FormClosed, Sub() _guidePage = Nothing
            _guidePage.Show(Me)
        Else
            _guidePage.Activate()
        End If
    End Sub

    Private Sub openRecordingDirLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles openRecordingDirLink.LinkClicked
        IO.Directory.CreateDirectory(AppConfig.AppVersion)
        Functions.ejn(AppConfig.AppVersion)
    End Sub

    ''' <summary>
    ''' Adds a recording's row to the recordings tab: channel, title, start, end and state. The
    ''' state's label is returned for the recording to update.
    ''' </summary>
    Friend Function AddRecordingRow(channel As String, title As String, recordStart As Date, recordEnd As Date) As Label
        noRecordsLabel.Visible = False
        Dim state As New Label With {.AutoSize = True, .Text = "Scheduled"}
        Dim row As Integer = liveRecordsPanel.RowCount
        liveRecordsPanel.RowCount += 1
        liveRecordsPanel.Controls.Add(New Label With {.AutoSize = True, .Text = channel}, 0, row)
        liveRecordsPanel.Controls.Add(New Label With {.AutoSize = True, .Text = title}, 1, row)
        liveRecordsPanel.Controls.Add(New Label With {.AutoSize = True, .Text = recordStart.ToString("g")}, 2, row)
        liveRecordsPanel.Controls.Add(New Label With {.AutoSize = True, .Text = recordEnd.ToString("g")}, 3, row)
        liveRecordsPanel.Controls.Add(state, 4, row)
        Return state
    End Function

End Class
