''' <summary>
''' The accessors through which the program's parts reach the main window's controls.
''' </summary>
Partial Public Class Main

    Private ReadOnly _statusProvider As New StatusProvider(Me)
    Private _guidePage As EPGGrid

    ''' <summary>
    ''' What every channel click does first: the running listing stops, the channel becomes the
    ''' selected one, its lists are emptied and its page shown (the custom-address page for the
    ''' custom-address button).
    ''' </summary>
    Friend Sub SelectChannel(button As ChannelButton)
        If _downloadWorker IsNot Nothing Then
            _downloadWorker.CancelAsync()
            _downloadWorker.GetCancelEvent().Set()
        End If
        AppData.SelectedChannelIndex = CInt(button.Channel)
        programsListView.Items.Clear()
        GetStartButton().Enabled = False : GetChannelMenuButton().Enabled = False : GetPrimaryButton().Enabled = False
        categories.Items.Clear()
        Dim isCustom As Boolean = button.Channel = AppData.Channel.Custom
        customUrlPanel.Visible = isCustom
        summaryTab.SetOverlayVisible(isCustom)
        If isCustom Then customUrlPanel.BringToFront()
    End Sub

    Friend Function GetChannelSelector() As PlainComboBox
        Return categories
    End Function

    Friend Function GetProgramsList() As ProgramsListView
        Return programsListView
    End Function

    Friend Function GetStatusProvider() As StatusProvider
        Return _statusProvider
    End Function

    Friend Function GetLogoPicture() As PictureBox
        Return loadingPictureBox
    End Function

    Friend Function GetChannelImages() As ProgramListNotice
        Return programListNotice
    End Function

    Friend Function GetStartButton() As ProgramButtonBase
        Return watchButton
    End Function

    Friend Function GetPrimaryButton() As Button
        Return downloadButton
    End Function

    Friend Function GetChannelMenuButton() As Button
        Return saveProgramInfosButton
    End Function

    Friend Function GetFooterLayout() As FlowLayoutPanel
        Return commandsFlowPanel
    End Function

    Friend Function GetToolbarLayout() As TableLayoutPanel
        Return categoriesTablePanel
    End Function

    ''' <summary>
    ''' The category selector is this window's search field.
    ''' </summary>
    Friend ReadOnly Property fSearch As PlainComboBox
        Get
            Return categories
        End Get
    End Property

    Friend Function GetInfoPanel() As TableLayoutPanel
        Return tableLayoutPanel3
    End Function

    Friend Function GetInfoProvider() As ListContextMenu
        Return watchContextMenu
    End Function

    ''' <summary>
    ''' The open TV guide, or Nothing.
    ''' </summary>
    Friend Function GetGuidePage() As EPGGrid
        Return _guidePage
    End Function

    Friend Function GetProgramsTab() As TabPage
        Return downloadsTab
    End Function

    Friend ReadOnly Property tcMain As MainTabControl
        Get
            Return mainTabControl
        End Get
    End Property

    Friend ReadOnly Property cboUrl As ComboBox
        Get
            Return customUrlComboBox
        End Get
    End Property

    ''' <summary>
    ''' The button that pauses and resumes the downloads.
    ''' </summary>
    Friend ReadOnly Property stripButtoncontinue As Button
        Get
            Return pauseDownloadButton
        End Get
    End Property

    ''' <summary>
    ''' Tells the window that a download ended: DownloadCompleted queues the file for conversion.
    ''' </summary>
    Friend ReadOnly Property DownloadNotifier As Main
        Get
            Return Me
        End Get
    End Property

    Friend Sub DownloadCompleted(path As String, selected As Boolean, format As ContainerFormatMapper.ContainerFormat)
        If format <> ContainerFormatMapper.ContainerFormat.Unspecified Then transcodeListView.TryAddItem(path, selected, format)
    End Sub

    ''' <summary>
    ''' The window has no icon of its own in the notification area: the form carries the icon.
    ''' </summary>
    Friend Function GetTrayIcon() As Form
        Return Me
    End Function

    ''' <summary>
    ''' The busy state of the programme listing.
    ''' </summary>
    Friend NotInheritable Class StatusProvider
        Private ReadOnly _owner As Main
        ''' <summary>
        ''' The list is busy with a click that is not finished.
        ''' </summary>
        Public bmi As Boolean

        Public Sub New(owner As Main)
            _owner = owner
        End Sub

        Public Sub SetBusy(busy As Boolean)
            _owner.stopProgramsButton.Enabled = busy
            _owner.UseWaitCursor = busy
            If busy Then DownloadWorker.BusyStatus = Me
        End Sub

        Public Sub bmw(busy As Boolean)
            SetBusy(busy)
        End Sub

        ''' <summary>
        ''' Saves the selected programme's details, as the programme list's menu asks.
        ''' </summary>
        Public Sub bmw()
            bmi = True
            _owner.summaryTab.SaveItemToFile()
        End Sub
    End Class

End Class
