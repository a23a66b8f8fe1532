' Handles the channel buttons on the main form, where each click either starts a background load
' or refills the channel selector with fixed label sets. Each load handler marks the status as
' busy and empties the AppData collections its run fills. It then wires the worker's DoWork,
' ProgressChanged and RunWorkerCompleted handlers, starts the worker and disables the selector.
' The list handlers replace the selector's items and select the first one. CancelLoading stops the
' download worker and returns the form to its search view.
Partial Public Class Main
	Inherits Form

	Friend WithEvents NinthChannelButton As ChannelButton
	Friend WithEvents ChannelNumberLabel As Label

	''' <summary>
	''' The sender is cast to ChannelButton to read its channel, so wiring this handler to any other
	''' control type throws InvalidCastException. Handlers are attached before RunWorkerAsync so
	''' that no event from the run is missed.
	''' </summary>
	Private Sub StartChannelLoad(ByVal sender As Object, ByVal e As EventArgs) Handles rio2016Button.Click
		GetStatusProvider.SetBusy(True)
		AppData.ChannelPairs.Clear()
		Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
		worker.SetChannel(DirectCast(sender, ChannelButton).Channel)
		AddHandler worker.DoWork, AddressOf FetchChannelList
		AddHandler worker.ProgressChanged, AddressOf AddReportedChannel
		AddHandler worker.RunWorkerCompleted, AddressOf ShowSortedChannels
		worker.RunWorkerAsync()
		GetChannelSelector.Enabled = False
	End Sub

	Private Sub CancelLoading(ByVal sender As Object, ByVal e As EventArgs)
		Try
			' Any exception from these two calls is ignored, so the view reset below always runs.
			' The resume event is set after the cancel request, so anything waiting on it is
			' released with cancellation already pending.
			_downloadWorker.CancelAsync()
			_downloadWorker.ResumeEvent().Set()
		Catch ex As Exception
		End Try
		GetLogoPicture.Visible = False
		GetFooterLayout.Visible = False
		GetToolbarLayout.Visible = True
		fSearch.Text = String.Empty
		fSearch.Focus()
	End Sub

	Private Sub StartGuideLoad(ByVal sender As Object, ByVal e As EventArgs) Handles tf1Button.Click
		GetStatusProvider.SetBusy(True)
		AppData.FavoriteIds.Clear()
		AppData.HiddenIds.Clear()
		Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
		worker.SetChannel(DirectCast(sender, ChannelButton).Channel)
		AddHandler worker.DoWork, AddressOf LoadCachedItems
		AddHandler worker.ProgressChanged, AddressOf AddCachedItem
		AddHandler worker.RunWorkerCompleted, AddressOf ShowCachedItems
		GetChannelImages.Visible = False
		GetLogoPicture.Visible = True
		GetProgramsList.Focus()
		worker.RunWorkerAsync()
		GetChannelSelector.Enabled = False
	End Sub

	Private Sub ShowChannelList(ByVal sender As Object, ByVal e As EventArgs) Handles france2Button.Click
		GetChannelSelector.Items.Clear()
		GetChannelSelector.Items.AddRange(AppData.TimeSlotLabels)
		' Setting SelectedIndex to 0 needs at least one label, otherwise the assignment throws
		' ArgumentOutOfRangeException.
		GetChannelSelector.SelectedIndex = 0
		GetChannelSelector.Enabled = True
	End Sub

	Private Sub ShowExtendedChannelList(ByVal sender As Object, ByVal e As EventArgs) Handles france3Button.Click
		GetChannelSelector.Items.Clear()
		GetChannelSelector.Items.AddRange(AppData.TimeSlotLabels)
		' Genres are added after the time slots, so with 4 time slot labels and 3 genres the list
		' holds 7 items, with the genres at indices 4 to 6.
		GetChannelSelector.Items.AddRange(AppData.GenreLabels)
		GetChannelSelector.SelectedIndex = 0
		GetChannelSelector.Enabled = True
	End Sub

	Private Sub StartRegionLoad(ByVal sender As Object, ByVal e As EventArgs) Handles canalPlusButton.Click
		GetStatusProvider.SetBusy(True)
		AppData.RecordedTitles.Clear()
		AppData.ScheduledTitles.Clear()
		Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
		worker.SetChannel(DirectCast(sender, ChannelButton).Channel)
		AddHandler worker.DoWork, AddressOf LoadCanalPlusTree
		AddHandler worker.ProgressChanged, AddressOf AddCanalPlusItem
		AddHandler worker.RunWorkerCompleted, AddressOf ShowCanalPlusItems
		GetChannelImages.Visible = False
		GetLogoPicture.Visible = True
		GetProgramsList.Focus()
		worker.RunWorkerAsync()
		GetChannelSelector.Enabled = False
	End Sub

	Private Sub ShowRegionChannelList(ByVal sender As Object, ByVal e As EventArgs) Handles france5Button.Click
		GetChannelSelector.Items.Clear()
		GetChannelSelector.Items.AddRange(AppData.TimeSlotLabels)
		GetChannelSelector.Items.AddRange(AppData.ErrorMessages)
		GetChannelSelector.SelectedIndex = 0
		GetChannelSelector.Enabled = True
	End Sub

	Private Sub ShowPreset(ByVal sender As Object, ByVal e As EventArgs) Handles m6Button.Click, w9Button.Click, sixTerButton.Click
		' One handler serves three buttons, and all of them show the same column header labels.
		GetChannelSelector.FillItems(AppData.ColumnHeaders)
	End Sub

	Private Sub StartArchiveLoad(ByVal sender As Object, ByVal e As EventArgs) Handles arteButton.Click
		GetStatusProvider.SetBusy(True)
		AppData.PendingHeaderPairs.Clear()
		Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
		worker.SetChannel(DirectCast(sender, ChannelButton).Channel)
		AddHandler worker.DoWork, AddressOf DiscoverPrograms
		AddHandler worker.ProgressChanged, AddressOf OnDiscoveryProgress
		AddHandler worker.RunWorkerCompleted, AddressOf OnDiscoveryCompleted
		worker.RunWorkerAsync()
		GetChannelSelector.Enabled = False
	End Sub

End Class
