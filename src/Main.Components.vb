Partial Public Class Main
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.verticalSplitter = New System.Windows.Forms.SplitContainer()
        Me.horizontalSplitter = New HorizontalSplitContainer()
        Me.horizontalButtonsPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.tf1Button = New ChannelButton()
        Me.france2Button = New ChannelButton()
        Me.france3Button = New ChannelButton()
        Me.canalPlusButton = New ChannelButton()
        Me.france5Button = New ChannelButton()
        Me.m6Button = New ChannelButton()
        Me.arteButton = New ChannelButton()
        Me.d8Button = New ChannelButton()
        Me.w9Button = New ChannelButton()
        Me.tmcButton = New ChannelButton()
        Me.nt1Button = New ChannelButton()
        Me.nrj12Button = New ChannelButton()
        Me.lcpButton = New ChannelButton()
        Me.france4Button = New ChannelButton()
        Me.bfmtvButton = New ChannelButton()
        Me.iteleButton = New ChannelButton()
        Me.btnD17 = New ChannelButton()
        Me.gulliButton = New ChannelButton()
        Me.franceOButton = New ChannelButton()
        Me.hd1Button = New ChannelButton()
        Me.lEquipe21Button = New ChannelButton()
        Me.sixTerButton = New ChannelButton()
        Me.numero23Button = New ChannelButton()
        Me.rmcDecouverteButton = New ChannelButton()
        Me.cherie25Button = New ChannelButton()
        Me.lciButton = New ChannelButton()
        Me.franceinfoButton = New ChannelButton()
        Me.idf1Button = New ChannelButton()
        Me.bfmBusinessButton = New ChannelButton()
        Me.publicSenatButton = New ChannelButton()
        Me.tv5MondeButton = New ChannelButton()
        Me.outreMer1ereButton = New ChannelButton()
        Me.histoireButton = New ChannelButton()
        Me.equidiaButton = New ChannelButton()
        Me.beinSportButton = New ChannelButton()
        Me.rio2016Button = New ChannelButton()
        Me.rtbfButton = New ChannelButton()
        Me.rtsButton = New ChannelButton()
        Me.iciToutvButton = New ChannelButton()
        Me.vTeleButton = New ChannelButton()
        Me.NinthChannelButton = New ChannelButton()
        Me.btnFrance24 = New ChannelButton()
        Me.customUrlButton = New ChannelButton()
        Me.ChannelNumberLabel = New System.Windows.Forms.Label()
        Me.categoriesTablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.categoriesLabel = New System.Windows.Forms.Label()
        Me.categories = New PlainComboBox()
        Me.stopProgramsButton = New System.Windows.Forms.Button()
        Me.programsListView = New ProgramsListView()
        Me.iconColumn = New System.Windows.Forms.ColumnHeader()
        Me.programsColumn1 = New System.Windows.Forms.ColumnHeader()
        Me.programsColumn2 = New System.Windows.Forms.ColumnHeader()
        Me.programsColumn3 = New System.Windows.Forms.ColumnHeader()
        Me.ilLvPrograms = New System.Windows.Forms.ImageList(Me._components)
        Me.programListNotice = New ProgramListNotice()
        Me.loadingPictureBox = New System.Windows.Forms.PictureBox()
        Me.commandsFlowPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.watchLink = New ActionLinkLabel()
        Me.downloadLink = New ActionLinkLabel()
        Me.watchMenuLink = New HoverableLink()
        Me.watchContextMenu = New ListContextMenu()
        Me.customUrlPanel = New System.Windows.Forms.Panel()
        Me.customUrlTablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.customUrlInstructionsLabel = New System.Windows.Forms.Label()
        Me.tableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.label1 = New System.Windows.Forms.Label()
        Me.customUrlComboBox = New System.Windows.Forms.ComboBox()
        Me.customHttpUrlOkButton = New System.Windows.Forms.Button()
        Me.lblCustomUrlStatus = New System.Windows.Forms.Label()
        Me.foundLinksPanel = New DownloadPanel()
        Me.mmsHlsTablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.label4 = New System.Windows.Forms.Label()
        Me.avFormatCheckBox = New System.Windows.Forms.CheckBox()
        Me.customUrlMsdlOkButton = New System.Windows.Forms.Button()
        Me.rtmpUrlConfigurator = New CustomUrlConfigurator()
        Me.customProviderTablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.customProviderFlowPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.customProviderLabel = New System.Windows.Forms.Label()
        Me.customProvidersComboBox = New System.Windows.Forms.ComboBox()
        Me.customProvidersInstructionsLabel = New System.Windows.Forms.Label()
        Me.mainTabControl = New MainTabControl()
        Me.summaryTab = New ItemPreviewPage()
        Me.downloadsTab = New System.Windows.Forms.TabPage()
        Me.downloadsTablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.downloadsTableFlowPanel = New PaddedTexturedFlowPanel()
        Me.openDownloadsLink = New ActionLinkLabel()
        Me.openDownloads2Link = New ActionLinkLabel()
        Me.label2 = New System.Windows.Forms.Label()
        Me.upLink = New ActionLinkLabel()
        Me.downLink = New ActionLinkLabel()
        Me.clearListLink = New ActionLinkLabel()
        Me.downloadsListView = New DownloadsListView()
        Me.downloadsTitleColumn = New System.Windows.Forms.ColumnHeader()
        Me.fileFormatColumn = New System.Windows.Forms.ColumnHeader()
        Me.downloadsStatusColumn = New System.Windows.Forms.ColumnHeader()
        Me.receivedColumn = New System.Windows.Forms.ColumnHeader()
        Me.downloadsBitrateColumn = New System.Windows.Forms.ColumnHeader()
        Me.downloadsEtaColumn = New System.Windows.Forms.ColumnHeader()
        Me.fileSizeColumn = New System.Windows.Forms.ColumnHeader()
        Me.filesContextMenu = New System.Windows.Forms.ContextMenu()
        Me.downloadsImageList = New System.Windows.Forms.ImageList(Me._components)
        Me.freeDiskSpaceLabel = New System.Windows.Forms.Label()
        Me.pauseDownloadButton = New System.Windows.Forms.Button()
        Me.freeDiskSpaceTimer = New System.Windows.Forms.Timer(Me._components)
        Me.conversionTab = New System.Windows.Forms.TabPage()
        Me.transcodeTablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.transcodeTableFlowPanel = New PaddedTexturedFlowPanel()
        Me.addLink = New ActionLinkLabel()
        Me.removeLink = New ActionLinkLabel()
        Me.toMp4Link = New ActionLinkLabel()
        Me.toMkvLink = New ActionLinkLabel()
        Me.label3 = New System.Windows.Forms.Label()
        Me.mergeLink = New ActionLinkLabel()
        Me.mpeg2TsFixLink = New ActionLinkLabel()
        Me.mpeg4FixLink = New ActionLinkLabel()
        Me.panel2 = New System.Windows.Forms.Panel()
        Me.transcodeListView = New TranscodeQueueListView()
        Me.transcodeColumn4 = New System.Windows.Forms.ColumnHeader()
        Me.transcodeColumn5 = New System.Windows.Forms.ColumnHeader()
        Me.transcodeColumn6 = New System.Windows.Forms.ColumnHeader()
        Me.transcodeColumn7 = New System.Windows.Forms.ColumnHeader()
        Me.transcodeColumn8 = New System.Windows.Forms.ColumnHeader()
        Me.transcodeColumn9 = New System.Windows.Forms.ColumnHeader()
        Me.transcodeColumn10 = New System.Windows.Forms.ColumnHeader()
        Me.column11 = New System.Windows.Forms.ColumnHeader()
        Me.column12 = New System.Windows.Forms.ColumnHeader()
        Me.recordingsTab = New System.Windows.Forms.TabPage()
        Me.tableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.toolbarFlowPanel = New PaddedTexturedFlowPanel()
        Me.openRecordingDirLink = New ActionLinkLabel()
        Me.label32 = New System.Windows.Forms.Label()
        Me.epgLink = New ActionLinkLabel()
        Me.tableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label13 = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.label15 = New System.Windows.Forms.Label()
        Me.label16 = New System.Windows.Forms.Label()
        Me.label17 = New System.Windows.Forms.Label()
        Me.label18 = New System.Windows.Forms.Label()
        Me.label19 = New System.Windows.Forms.Label()
        Me.label20 = New System.Windows.Forms.Label()
        Me.label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.label23 = New System.Windows.Forms.Label()
        Me.label24 = New System.Windows.Forms.Label()
        Me.label25 = New System.Windows.Forms.Label()
        Me.label26 = New System.Windows.Forms.Label()
        Me.label27 = New System.Windows.Forms.Label()
        Me.label28 = New System.Windows.Forms.Label()
        Me.label29 = New System.Windows.Forms.Label()
        Me.label30 = New System.Windows.Forms.Label()
        Me.recordLineRightPaddingLabel = New System.Windows.Forms.Label()
        Me.liveRecordsPanel = New ChannelGrid()
        Me.noRecordsLabel = New System.Windows.Forms.Label()
        Me.statusTab = New System.Windows.Forms.TabPage()
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.label6 = New System.Windows.Forms.Label()
        Me.statusGridView = New GridDataSource()
        Me.statusColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.statusColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.label7 = New System.Windows.Forms.Label()
        Me.computerStateComboBox = New AutoSizeComboBox()
        Me.proxyLabel = New System.Windows.Forms.Label()
        Me.aboutTab = New System.Windows.Forms.TabPage()
        Me.tableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.linkLabel1 = New ActionLinkLabel()
        Me.donatePictureBox = New System.Windows.Forms.PictureBox()
        Me.tableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.watchButton = New ProgramButtonBase()
        Me.downloadButton = New System.Windows.Forms.Button()
        Me.saveProgramInfosButton = New System.Windows.Forms.Button()
        Me.label5 = New System.Windows.Forms.Label()
        Me.optionsButton = New System.Windows.Forms.Button()
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.checkVersionWorker = New System.ComponentModel.BackgroundWorker()
        Me.ipLookupWorker = New System.ComponentModel.BackgroundWorker()
        Me.tcp1935CheckWorker = New System.ComponentModel.BackgroundWorker()
        Me.proxyCheckWorker = New System.ComponentModel.BackgroundWorker()
        Me.verticalSplitter.Panel1.SuspendLayout()
        Me.verticalSplitter.Panel2.SuspendLayout()
        Me.verticalSplitter.SuspendLayout()
        Me.horizontalSplitter.Panel1.SuspendLayout()
        Me.horizontalSplitter.Panel2.SuspendLayout()
        Me.horizontalSplitter.SuspendLayout()
        Me.horizontalButtonsPanel.SuspendLayout()
        Me.categoriesTablePanel.SuspendLayout()
        Me.commandsFlowPanel.SuspendLayout()
        Me.customUrlPanel.SuspendLayout()
        Me.customUrlTablePanel.SuspendLayout()
        Me.tableLayoutPanel6.SuspendLayout()
        Me.mmsHlsTablePanel.SuspendLayout()
        Me.customProviderTablePanel.SuspendLayout()
        Me.customProviderFlowPanel.SuspendLayout()
        Me.mainTabControl.SuspendLayout()
        Me.downloadsTab.SuspendLayout()
        Me.downloadsTablePanel.SuspendLayout()
        Me.downloadsTableFlowPanel.SuspendLayout()
        Me.conversionTab.SuspendLayout()
        Me.transcodeTablePanel.SuspendLayout()
        Me.transcodeTableFlowPanel.SuspendLayout()
        Me.panel2.SuspendLayout()
        Me.recordingsTab.SuspendLayout()
        Me.tableLayoutPanel4.SuspendLayout()
        Me.toolbarFlowPanel.SuspendLayout()
        Me.tableLayoutPanel5.SuspendLayout()
        Me.liveRecordsPanel.SuspendLayout()
        Me.statusTab.SuspendLayout()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.aboutTab.SuspendLayout()
        Me.tableLayoutPanel2.SuspendLayout()
        Me.tableLayoutPanel3.SuspendLayout()
        CType(Me.loadingPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.donatePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.verticalSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.verticalSplitter.Location = New System.Drawing.Point(0, 0)
        Me.verticalSplitter.Name = "verticalSplitter"
        Me.verticalSplitter.Panel1.Controls.Add(Me.horizontalSplitter)
        Me.verticalSplitter.Panel2.Controls.Add(Me.mainTabControl)
        Me.verticalSplitter.Panel2.Controls.Add(Me.tableLayoutPanel3)
        Me.verticalSplitter.Size = New System.Drawing.Size(1000, 700)
        Me.verticalSplitter.SplitterDistance = 470
        Me.verticalSplitter.TabIndex = 0
        Me.horizontalSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.horizontalSplitter.Location = New System.Drawing.Point(0, 0)
        Me.horizontalSplitter.Name = "horizontalSplitter"
        Me.horizontalSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.horizontalSplitter.Panel1.Controls.Add(Me.horizontalButtonsPanel)
        Me.horizontalSplitter.Panel1.Controls.Add(Me.ChannelNumberLabel)
        Me.horizontalSplitter.Panel2.Controls.Add(Me.loadingPictureBox)
        Me.horizontalSplitter.Panel2.Controls.Add(Me.customUrlPanel)
        Me.horizontalSplitter.Panel2.Controls.Add(Me.programsListView)
        Me.horizontalSplitter.Panel2.Controls.Add(Me.programListNotice)
        Me.horizontalSplitter.Panel2.Controls.Add(Me.commandsFlowPanel)
        Me.horizontalSplitter.Panel2.Controls.Add(Me.categoriesTablePanel)
        Me.horizontalSplitter.Size = New System.Drawing.Size(470, 700)
        Me.horizontalSplitter.SplitterDistance = 250
        Me.horizontalSplitter.TabIndex = 0
        Me.horizontalButtonsPanel.AutoScroll = True
        Me.horizontalButtonsPanel.Controls.Add(Me.tf1Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.france2Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.france3Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.canalPlusButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.france5Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.m6Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.arteButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.d8Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.w9Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.tmcButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.nt1Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.nrj12Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.lcpButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.france4Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.bfmtvButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.iteleButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.btnD17)
        Me.horizontalButtonsPanel.Controls.Add(Me.gulliButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.franceOButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.hd1Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.lEquipe21Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.sixTerButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.numero23Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.rmcDecouverteButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.cherie25Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.lciButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.franceinfoButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.idf1Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.bfmBusinessButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.publicSenatButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.tv5MondeButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.outreMer1ereButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.histoireButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.equidiaButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.beinSportButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.rio2016Button)
        Me.horizontalButtonsPanel.Controls.Add(Me.rtbfButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.rtsButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.iciToutvButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.vTeleButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.NinthChannelButton)
        Me.horizontalButtonsPanel.Controls.Add(Me.btnFrance24)
        Me.horizontalButtonsPanel.Controls.Add(Me.customUrlButton)
        Me.horizontalButtonsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.horizontalButtonsPanel.Location = New System.Drawing.Point(0, 0)
        Me.horizontalButtonsPanel.Name = "horizontalButtonsPanel"
        Me.horizontalButtonsPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.horizontalButtonsPanel.Size = New System.Drawing.Size(470, 237)
        Me.horizontalButtonsPanel.TabIndex = 0
        Me.tf1Button.Channel = AppData.Channel.TF1
        Me.tf1Button.Name = "tf1Button"
        Me.tf1Button.Size = New System.Drawing.Size(104, 30)
        Me.tf1Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.TF1) - 1)
        Me.france2Button.Channel = AppData.Channel.France2
        Me.france2Button.Name = "france2Button"
        Me.france2Button.Size = New System.Drawing.Size(104, 30)
        Me.france2Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.France2) - 1)
        Me.france3Button.Channel = AppData.Channel.France3
        Me.france3Button.Name = "france3Button"
        Me.france3Button.Size = New System.Drawing.Size(104, 30)
        Me.france3Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.France3) - 1)
        Me.canalPlusButton.Channel = AppData.Channel.CanalPlus
        Me.canalPlusButton.Name = "canalPlusButton"
        Me.canalPlusButton.Size = New System.Drawing.Size(104, 30)
        Me.canalPlusButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.CanalPlus) - 1)
        Me.france5Button.Channel = AppData.Channel.France5
        Me.france5Button.Name = "france5Button"
        Me.france5Button.Size = New System.Drawing.Size(104, 30)
        Me.france5Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.France5) - 1)
        Me.m6Button.Channel = AppData.Channel.M6
        Me.m6Button.Name = "m6Button"
        Me.m6Button.Size = New System.Drawing.Size(104, 30)
        Me.m6Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.M6) - 1)
        Me.arteButton.Channel = AppData.Channel.Arte
        Me.arteButton.Name = "arteButton"
        Me.arteButton.Size = New System.Drawing.Size(104, 30)
        Me.arteButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Arte) - 1)
        Me.d8Button.Channel = AppData.Channel.C8
        Me.d8Button.Name = "d8Button"
        Me.d8Button.Size = New System.Drawing.Size(104, 30)
        Me.d8Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.C8) - 1)
        Me.w9Button.Channel = AppData.Channel.W9
        Me.w9Button.Name = "w9Button"
        Me.w9Button.Size = New System.Drawing.Size(104, 30)
        Me.w9Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.W9) - 1)
        Me.tmcButton.Channel = AppData.Channel.TMC
        Me.tmcButton.Name = "tmcButton"
        Me.tmcButton.Size = New System.Drawing.Size(104, 30)
        Me.tmcButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.TMC) - 1)
        Me.nt1Button.Channel = AppData.Channel.NT1
        Me.nt1Button.Name = "nt1Button"
        Me.nt1Button.Size = New System.Drawing.Size(104, 30)
        Me.nt1Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.NT1) - 1)
        Me.nrj12Button.Channel = AppData.Channel.NRJ12
        Me.nrj12Button.Name = "nrj12Button"
        Me.nrj12Button.Size = New System.Drawing.Size(104, 30)
        Me.nrj12Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.NRJ12) - 1)
        Me.lcpButton.Channel = AppData.Channel.LCP
        Me.lcpButton.Name = "lcpButton"
        Me.lcpButton.Size = New System.Drawing.Size(104, 30)
        Me.lcpButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.LCP) - 1)
        Me.france4Button.Channel = AppData.Channel.France4
        Me.france4Button.Name = "france4Button"
        Me.france4Button.Size = New System.Drawing.Size(104, 30)
        Me.france4Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.France4) - 1)
        Me.bfmtvButton.Channel = AppData.Channel.BFMTV
        Me.bfmtvButton.Name = "bfmtvButton"
        Me.bfmtvButton.Size = New System.Drawing.Size(104, 30)
        Me.bfmtvButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.BFMTV) - 1)
        Me.iteleButton.Channel = AppData.Channel.ITele
        Me.iteleButton.Name = "iteleButton"
        Me.iteleButton.Size = New System.Drawing.Size(104, 30)
        Me.iteleButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.ITele) - 1)
        Me.btnD17.Channel = AppData.Channel.CStar
        Me.btnD17.Name = "btnD17"
        Me.btnD17.Size = New System.Drawing.Size(104, 30)
        Me.btnD17.Text = AppData.ChannelLabels(CInt(AppData.Channel.CStar) - 1)
        Me.gulliButton.Channel = AppData.Channel.Gulli
        Me.gulliButton.Name = "gulliButton"
        Me.gulliButton.Size = New System.Drawing.Size(104, 30)
        Me.gulliButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Gulli) - 1)
        Me.franceOButton.Channel = AppData.Channel.FranceO
        Me.franceOButton.Name = "franceOButton"
        Me.franceOButton.Size = New System.Drawing.Size(104, 30)
        Me.franceOButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.FranceO) - 1)
        Me.hd1Button.Channel = AppData.Channel.HD1
        Me.hd1Button.Name = "hd1Button"
        Me.hd1Button.Size = New System.Drawing.Size(104, 30)
        Me.hd1Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.HD1) - 1)
        Me.lEquipe21Button.Channel = AppData.Channel.LaChaineLEquipe
        Me.lEquipe21Button.Name = "lEquipe21Button"
        Me.lEquipe21Button.Size = New System.Drawing.Size(104, 30)
        Me.lEquipe21Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.LaChaineLEquipe) - 1)
        Me.sixTerButton.Channel = AppData.Channel.Sixter
        Me.sixTerButton.Name = "sixTerButton"
        Me.sixTerButton.Size = New System.Drawing.Size(104, 30)
        Me.sixTerButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Sixter) - 1)
        Me.numero23Button.Channel = AppData.Channel.Numero23
        Me.numero23Button.Name = "numero23Button"
        Me.numero23Button.Size = New System.Drawing.Size(104, 30)
        Me.numero23Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.Numero23) - 1)
        Me.rmcDecouverteButton.Channel = AppData.Channel.RMCDecouverte
        Me.rmcDecouverteButton.Name = "rmcDecouverteButton"
        Me.rmcDecouverteButton.Size = New System.Drawing.Size(104, 30)
        Me.rmcDecouverteButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.RMCDecouverte) - 1)
        Me.cherie25Button.Channel = AppData.Channel.Cherie25
        Me.cherie25Button.Name = "cherie25Button"
        Me.cherie25Button.Size = New System.Drawing.Size(104, 30)
        Me.cherie25Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.Cherie25) - 1)
        Me.lciButton.Channel = AppData.Channel.LCI
        Me.lciButton.Name = "lciButton"
        Me.lciButton.Size = New System.Drawing.Size(104, 30)
        Me.lciButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.LCI) - 1)
        Me.franceinfoButton.Channel = AppData.Channel.Franceinfo
        Me.franceinfoButton.Name = "franceinfoButton"
        Me.franceinfoButton.Size = New System.Drawing.Size(104, 30)
        Me.franceinfoButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Franceinfo) - 1)
        Me.idf1Button.Channel = AppData.Channel.IDF1
        Me.idf1Button.Name = "idf1Button"
        Me.idf1Button.Size = New System.Drawing.Size(104, 30)
        Me.idf1Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.IDF1) - 1)
        Me.bfmBusinessButton.Channel = AppData.Channel.BFMBusiness
        Me.bfmBusinessButton.Name = "bfmBusinessButton"
        Me.bfmBusinessButton.Size = New System.Drawing.Size(104, 30)
        Me.bfmBusinessButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.BFMBusiness) - 1)
        Me.publicSenatButton.Channel = AppData.Channel.PublicSenat
        Me.publicSenatButton.Name = "publicSenatButton"
        Me.publicSenatButton.Size = New System.Drawing.Size(104, 30)
        Me.publicSenatButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.PublicSenat) - 1)
        Me.tv5MondeButton.Channel = AppData.Channel.TV5Monde
        Me.tv5MondeButton.Name = "tv5MondeButton"
        Me.tv5MondeButton.Size = New System.Drawing.Size(104, 30)
        Me.tv5MondeButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.TV5Monde) - 1)
        Me.outreMer1ereButton.Channel = AppData.Channel.OutreMer1ere
        Me.outreMer1ereButton.Name = "outreMer1ereButton"
        Me.outreMer1ereButton.Size = New System.Drawing.Size(104, 30)
        Me.outreMer1ereButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.OutreMer1ere) - 1)
        Me.histoireButton.Channel = AppData.Channel.Histoire
        Me.histoireButton.Name = "histoireButton"
        Me.histoireButton.Size = New System.Drawing.Size(104, 30)
        Me.histoireButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Histoire) - 1)
        Me.equidiaButton.Channel = AppData.Channel.Equidia
        Me.equidiaButton.Name = "equidiaButton"
        Me.equidiaButton.Size = New System.Drawing.Size(104, 30)
        Me.equidiaButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Equidia) - 1)
        Me.beinSportButton.Channel = AppData.Channel.beINSPORTS
        Me.beinSportButton.Name = "beinSportButton"
        Me.beinSportButton.Size = New System.Drawing.Size(104, 30)
        Me.beinSportButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.beINSPORTS) - 1)
        Me.rio2016Button.Channel = AppData.Channel.Rio2016
        Me.rio2016Button.Name = "rio2016Button"
        Me.rio2016Button.Size = New System.Drawing.Size(104, 30)
        Me.rio2016Button.Text = AppData.ChannelLabels(CInt(AppData.Channel.Rio2016) - 1)
        Me.rtbfButton.Channel = AppData.Channel.RTBF
        Me.rtbfButton.Name = "rtbfButton"
        Me.rtbfButton.Size = New System.Drawing.Size(104, 30)
        Me.rtbfButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.RTBF) - 1)
        Me.rtsButton.Channel = AppData.Channel.RTS
        Me.rtsButton.Name = "rtsButton"
        Me.rtsButton.Size = New System.Drawing.Size(104, 30)
        Me.rtsButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.RTS) - 1)
        Me.iciToutvButton.Channel = AppData.Channel.ICIToutv
        Me.iciToutvButton.Name = "iciToutvButton"
        Me.iciToutvButton.Size = New System.Drawing.Size(104, 30)
        Me.iciToutvButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.ICIToutv) - 1)
        Me.vTeleButton.Channel = AppData.Channel.Noovo
        Me.vTeleButton.Name = "vTeleButton"
        Me.vTeleButton.Size = New System.Drawing.Size(104, 30)
        Me.vTeleButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Noovo) - 1)
        Me.NinthChannelButton.Channel = AppData.Channel.Euronews
        Me.NinthChannelButton.Name = "NinthChannelButton"
        Me.NinthChannelButton.Size = New System.Drawing.Size(104, 30)
        Me.NinthChannelButton.Text = AppData.ChannelLabels(CInt(AppData.Channel.Euronews) - 1)
        Me.btnFrance24.Channel = AppData.Channel.France24
        Me.btnFrance24.Name = "btnFrance24"
        Me.btnFrance24.Size = New System.Drawing.Size(104, 30)
        Me.btnFrance24.Text = AppData.ChannelLabels(CInt(AppData.Channel.France24) - 1)
        Me.customUrlButton.Channel = AppData.Channel.Custom
        Me.customUrlButton.Name = "customUrlButton"
        Me.customUrlButton.Size = New System.Drawing.Size(104, 30)
        Me.customUrlButton.Text = "Other address"
        Me.ChannelNumberLabel.AutoSize = True
        Me.ChannelNumberLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ChannelNumberLabel.Name = "ChannelNumberLabel"
        Me.categoriesTablePanel.AutoSize = True
        Me.categoriesTablePanel.ColumnCount = 3
        Me.categoriesTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.categoriesTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.categoriesTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.categoriesTablePanel.Controls.Add(Me.categoriesLabel, 0, 0)
        Me.categoriesTablePanel.Controls.Add(Me.categories, 1, 0)
        Me.categoriesTablePanel.Controls.Add(Me.stopProgramsButton, 2, 0)
        Me.categoriesTablePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.categoriesTablePanel.Name = "categoriesTablePanel"
        Me.categoriesTablePanel.RowCount = 1
        Me.categoriesTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.categoriesTablePanel.TabIndex = 0
        Me.categoriesLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.categoriesLabel.AutoSize = True
        Me.categoriesLabel.Name = "categoriesLabel"
        Me.categoriesLabel.Text = "Category:"
        Me.categories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.categories.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.categories.Name = "categories"
        Me.categories.TabIndex = 1
        Me.stopProgramsButton.AutoSize = True
        Me.stopProgramsButton.Name = "stopProgramsButton"
        Me.stopProgramsButton.TabIndex = 2
        Me.stopProgramsButton.Text = "Stop"
        Me.stopProgramsButton.UseVisualStyleBackColor = True
        Me.programsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.iconColumn, Me.programsColumn1, Me.programsColumn2, Me.programsColumn3})
        Me.programsListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.programsListView.FullRowSelect = True
        Me.programsListView.HideSelection = False
        Me.programsListView.Name = "programsListView"
        Me.programsListView.OwnerDraw = True
        Me.programsListView.SmallImageList = Me.ilLvPrograms
        Me.programsListView.TabIndex = 1
        Me.programsListView.View = System.Windows.Forms.View.Details
        Me.iconColumn.Text = ""
        Me.iconColumn.Width = 24
        Me.programsColumn1.Text = "Title"
        Me.programsColumn1.Width = 220
        Me.programsColumn2.Text = "Date"
        Me.programsColumn2.Width = 120
        Me.programsColumn3.Text = "Category"
        Me.programsColumn3.Width = 100
        Me.ilLvPrograms.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilLvPrograms.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilLvPrograms.TransparentColor = System.Drawing.Color.Transparent
        Me.programListNotice.Dock = System.Windows.Forms.DockStyle.Top
        Me.programListNotice.Name = "programListNotice"
        Me.programListNotice.Visible = False
        Me.loadingPictureBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.loadingPictureBox.Location = New System.Drawing.Point(219, 200)
        Me.loadingPictureBox.Name = "loadingPictureBox"
        Me.loadingPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.loadingPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.loadingPictureBox.TabStop = False
        Me.loadingPictureBox.Visible = False
        Me.commandsFlowPanel.AutoSize = True
        Me.commandsFlowPanel.Controls.Add(Me.watchLink)
        Me.commandsFlowPanel.Controls.Add(Me.downloadLink)
        Me.commandsFlowPanel.Controls.Add(Me.watchMenuLink)
        Me.commandsFlowPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.commandsFlowPanel.Name = "commandsFlowPanel"
        Me.commandsFlowPanel.TabIndex = 2
        Me.watchLink.AutoSize = True
        Me.watchLink.Name = "watchLink"
        Me.watchLink.TabStop = True
        Me.watchLink.Text = "Watch"
        Me.downloadLink.AutoSize = True
        Me.downloadLink.Name = "downloadLink"
        Me.downloadLink.TabStop = True
        Me.downloadLink.Text = "Download"
        Me.watchMenuLink.AutoSize = True
        Me.watchMenuLink.Name = "watchMenuLink"
        Me.watchMenuLink.TabStop = True
        Me.watchMenuLink.Text = "Watch with" & Global.Microsoft.VisualBasic.ChrW(8230)
        Me.customUrlPanel.Controls.Add(Me.customUrlTablePanel)
        Me.customUrlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.customUrlPanel.Name = "customUrlPanel"
        Me.customUrlPanel.TabIndex = 3
        Me.customUrlPanel.Visible = False
        Me.customUrlTablePanel.AutoScroll = True
        Me.customUrlTablePanel.ColumnCount = 1
        Me.customUrlTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.customUrlTablePanel.Controls.Add(Me.customUrlInstructionsLabel, 0, 0)
        Me.customUrlTablePanel.Controls.Add(Me.tableLayoutPanel6, 0, 1)
        Me.customUrlTablePanel.Controls.Add(Me.lblCustomUrlStatus, 0, 2)
        Me.customUrlTablePanel.Controls.Add(Me.foundLinksPanel, 0, 3)
        Me.customUrlTablePanel.Controls.Add(Me.mmsHlsTablePanel, 0, 4)
        Me.customUrlTablePanel.Controls.Add(Me.rtmpUrlConfigurator, 0, 5)
        Me.customUrlTablePanel.Controls.Add(Me.customProviderTablePanel, 0, 6)
        Me.customUrlTablePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.customUrlTablePanel.Name = "customUrlTablePanel"
        Me.customUrlTablePanel.Padding = New System.Windows.Forms.Padding(6)
        Me.customUrlTablePanel.RowCount = 8
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customUrlTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.customUrlTablePanel.TabIndex = 0
        Me.customUrlInstructionsLabel.AutoSize = True
        Me.customUrlInstructionsLabel.Name = "customUrlInstructionsLabel"
        Me.customUrlInstructionsLabel.Text = "Enter the address of a web page or of a stream."
        Me.tableLayoutPanel6.AutoSize = True
        Me.tableLayoutPanel6.ColumnCount = 3
        Me.tableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel6.Controls.Add(Me.label1, 0, 0)
        Me.tableLayoutPanel6.Controls.Add(Me.customUrlComboBox, 1, 0)
        Me.tableLayoutPanel6.Controls.Add(Me.customHttpUrlOkButton, 2, 0)
        Me.tableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel6.Name = "tableLayoutPanel6"
        Me.tableLayoutPanel6.RowCount = 1
        Me.tableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel6.TabIndex = 1
        Me.label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label1.AutoSize = True
        Me.label1.Name = "label1"
        Me.label1.Text = "Address:"
        Me.customUrlComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.customUrlComboBox.Name = "customUrlComboBox"
        Me.customUrlComboBox.TabIndex = 1
        Me.customHttpUrlOkButton.AutoSize = True
        Me.customHttpUrlOkButton.Name = "customHttpUrlOkButton"
        Me.customHttpUrlOkButton.TabIndex = 2
        Me.customHttpUrlOkButton.Text = "OK"
        Me.customHttpUrlOkButton.UseVisualStyleBackColor = True
        Me.lblCustomUrlStatus.AutoSize = True
        Me.lblCustomUrlStatus.Name = "lblCustomUrlStatus"
        Me.foundLinksPanel.AutoSize = True
        Me.foundLinksPanel.ColumnCount = 3
        Me.foundLinksPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.foundLinksPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.foundLinksPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.foundLinksPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.foundLinksPanel.Name = "foundLinksPanel"
        Me.foundLinksPanel.TabIndex = 3
        Me.mmsHlsTablePanel.AutoSize = True
        Me.mmsHlsTablePanel.ColumnCount = 3
        Me.mmsHlsTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.mmsHlsTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mmsHlsTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.mmsHlsTablePanel.Controls.Add(Me.label4, 0, 0)
        Me.mmsHlsTablePanel.Controls.Add(Me.avFormatCheckBox, 1, 0)
        Me.mmsHlsTablePanel.Controls.Add(Me.customUrlMsdlOkButton, 2, 0)
        Me.mmsHlsTablePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mmsHlsTablePanel.Name = "mmsHlsTablePanel"
        Me.mmsHlsTablePanel.RowCount = 1
        Me.mmsHlsTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.mmsHlsTablePanel.TabIndex = 4
        Me.label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label4.AutoSize = True
        Me.label4.Name = "label4"
        Me.label4.Text = "MMS or HLS stream:"
        Me.avFormatCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.avFormatCheckBox.AutoSize = True
        Me.avFormatCheckBox.Name = "avFormatCheckBox"
        Me.avFormatCheckBox.TabIndex = 1
        Me.avFormatCheckBox.Text = "Keep the audio/video format"
        Me.avFormatCheckBox.UseVisualStyleBackColor = True
        Me.customUrlMsdlOkButton.AutoSize = True
        Me.customUrlMsdlOkButton.Name = "customUrlMsdlOkButton"
        Me.customUrlMsdlOkButton.TabIndex = 2
        Me.customUrlMsdlOkButton.Text = "OK"
        Me.customUrlMsdlOkButton.UseVisualStyleBackColor = True
        Me.rtmpUrlConfigurator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtmpUrlConfigurator.Name = "rtmpUrlConfigurator"
        Me.rtmpUrlConfigurator.TabIndex = 5
        Me.customProviderTablePanel.AutoSize = True
        Me.customProviderTablePanel.ColumnCount = 1
        Me.customProviderTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.customProviderTablePanel.Controls.Add(Me.customProviderFlowPanel, 0, 0)
        Me.customProviderTablePanel.Controls.Add(Me.customProvidersInstructionsLabel, 0, 1)
        Me.customProviderTablePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.customProviderTablePanel.Name = "customProviderTablePanel"
        Me.customProviderTablePanel.RowCount = 2
        Me.customProviderTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customProviderTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.customProviderTablePanel.TabIndex = 6
        Me.customProviderFlowPanel.AutoSize = True
        Me.customProviderFlowPanel.Controls.Add(Me.customProviderLabel)
        Me.customProviderFlowPanel.Controls.Add(Me.customProvidersComboBox)
        Me.customProviderFlowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.customProviderFlowPanel.Name = "customProviderFlowPanel"
        Me.customProviderFlowPanel.TabIndex = 0
        Me.customProviderLabel.AutoSize = True
        Me.customProviderLabel.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.customProviderLabel.Name = "customProviderLabel"
        Me.customProviderLabel.Text = "Provider:"
        Me.customProvidersComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.customProvidersComboBox.Name = "customProvidersComboBox"
        Me.customProvidersComboBox.Size = New System.Drawing.Size(220, 21)
        Me.customProvidersComboBox.TabIndex = 1
        Me.customProvidersInstructionsLabel.AutoSize = True
        Me.customProvidersInstructionsLabel.Name = "customProvidersInstructionsLabel"
        Me.mainTabControl.Controls.Add(Me.summaryTab)
        Me.mainTabControl.Controls.Add(Me.downloadsTab)
        Me.mainTabControl.Controls.Add(Me.conversionTab)
        Me.mainTabControl.Controls.Add(Me.recordingsTab)
        Me.mainTabControl.Controls.Add(Me.statusTab)
        Me.mainTabControl.Controls.Add(Me.aboutTab)
        Me.mainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainTabControl.Name = "mainTabControl"
        Me.mainTabControl.SelectedIndex = 0
        Me.mainTabControl.TabIndex = 0
        Me.summaryTab.Name = "summaryTab"
        Me.summaryTab.Text = "Summary"
        Me.downloadsTab.Controls.Add(Me.downloadsTablePanel)
        Me.downloadsTab.Name = "downloadsTab"
        Me.downloadsTab.Text = "Downloads"
        Me.downloadsTab.UseVisualStyleBackColor = True
        Me.downloadsTablePanel.ColumnCount = 2
        Me.downloadsTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.downloadsTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.downloadsTablePanel.Controls.Add(Me.downloadsTableFlowPanel, 0, 0)
        Me.downloadsTablePanel.Controls.Add(Me.downloadsListView, 0, 1)
        Me.downloadsTablePanel.Controls.Add(Me.freeDiskSpaceLabel, 0, 2)
        Me.downloadsTablePanel.Controls.Add(Me.pauseDownloadButton, 1, 2)
        Me.downloadsTablePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.downloadsTablePanel.Name = "downloadsTablePanel"
        Me.downloadsTablePanel.RowCount = 3
        Me.downloadsTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.downloadsTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.downloadsTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.downloadsTablePanel.SetColumnSpan(Me.downloadsTableFlowPanel, 2)
        Me.downloadsTablePanel.SetColumnSpan(Me.downloadsListView, 2)
        Me.downloadsTablePanel.TabIndex = 0
        Me.downloadsTableFlowPanel.AutoSize = True
        Me.downloadsTableFlowPanel.Controls.Add(Me.openDownloadsLink)
        Me.downloadsTableFlowPanel.Controls.Add(Me.openDownloads2Link)
        Me.downloadsTableFlowPanel.Controls.Add(Me.label2)
        Me.downloadsTableFlowPanel.Controls.Add(Me.upLink)
        Me.downloadsTableFlowPanel.Controls.Add(Me.downLink)
        Me.downloadsTableFlowPanel.Controls.Add(Me.clearListLink)
        Me.downloadsTableFlowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.downloadsTableFlowPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.downloadsTableFlowPanel.Name = "downloadsTableFlowPanel"
        Me.downloadsTableFlowPanel.TabIndex = 0
        Me.openDownloadsLink.AutoSize = True
        Me.openDownloadsLink.Name = "openDownloadsLink"
        Me.openDownloadsLink.TabStop = True
        Me.openDownloadsLink.Text = "Open folder"
        Me.openDownloads2Link.AutoSize = True
        Me.openDownloads2Link.Name = "openDownloads2Link"
        Me.openDownloads2Link.TabStop = True
        Me.openDownloads2Link.Text = "Open file"
        Me.label2.AutoSize = True
        Me.label2.Name = "label2"
        Me.label2.Text = "|"
        Me.upLink.AutoSize = True
        Me.upLink.Name = "upLink"
        Me.upLink.TabStop = True
        Me.upLink.Text = "Move up"
        Me.downLink.AutoSize = True
        Me.downLink.Name = "downLink"
        Me.downLink.TabStop = True
        Me.downLink.Text = "Move down"
        Me.clearListLink.AutoSize = True
        Me.clearListLink.Name = "clearListLink"
        Me.clearListLink.TabStop = True
        Me.clearListLink.Text = "Clear list"
        Me.downloadsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.downloadsTitleColumn, Me.fileFormatColumn, Me.downloadsStatusColumn, Me.receivedColumn, Me.downloadsBitrateColumn, Me.downloadsEtaColumn, Me.fileSizeColumn})
        Me.downloadsListView.ContextMenu = Me.filesContextMenu
        Me.downloadsListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.downloadsListView.FullRowSelect = True
        Me.downloadsListView.HideSelection = False
        Me.downloadsListView.Name = "downloadsListView"
        Me.downloadsListView.SmallImageList = Me.downloadsImageList
        Me.downloadsListView.TabIndex = 1
        Me.downloadsListView.View = System.Windows.Forms.View.Details
        Me.downloadsTitleColumn.Text = "Title"
        Me.downloadsTitleColumn.Width = 220
        Me.fileFormatColumn.Text = "Format"
        Me.fileFormatColumn.Width = 60
        Me.downloadsStatusColumn.Text = "Progress"
        Me.downloadsStatusColumn.Width = 100
        Me.receivedColumn.Text = "Received"
        Me.receivedColumn.Width = 75
        Me.downloadsBitrateColumn.Text = "Speed"
        Me.downloadsBitrateColumn.Width = 75
        Me.downloadsEtaColumn.Text = "Time left"
        Me.downloadsEtaColumn.Width = 70
        Me.fileSizeColumn.Text = "Size"
        Me.fileSizeColumn.Width = 75
        Me.downloadsImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.downloadsImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.downloadsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.freeDiskSpaceLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.freeDiskSpaceLabel.AutoSize = True
        Me.freeDiskSpaceLabel.Name = "freeDiskSpaceLabel"
        Me.pauseDownloadButton.AutoSize = True
        Me.pauseDownloadButton.Name = "pauseDownloadButton"
        Me.pauseDownloadButton.TabIndex = 2
        Me.pauseDownloadButton.Text = "Pause"
        Me.pauseDownloadButton.UseVisualStyleBackColor = True
        Me.freeDiskSpaceTimer.Interval = 5000
        Me.conversionTab.Controls.Add(Me.transcodeTablePanel)
        Me.conversionTab.Name = "conversionTab"
        Me.conversionTab.Text = "Conversion"
        Me.conversionTab.UseVisualStyleBackColor = True
        Me.transcodeTablePanel.ColumnCount = 1
        Me.transcodeTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.transcodeTablePanel.Controls.Add(Me.transcodeTableFlowPanel, 0, 0)
        Me.transcodeTablePanel.Controls.Add(Me.panel2, 0, 1)
        Me.transcodeTablePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.transcodeTablePanel.Name = "transcodeTablePanel"
        Me.transcodeTablePanel.RowCount = 2
        Me.transcodeTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.transcodeTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.transcodeTablePanel.TabIndex = 0
        Me.transcodeTableFlowPanel.AutoSize = True
        Me.transcodeTableFlowPanel.Controls.Add(Me.addLink)
        Me.transcodeTableFlowPanel.Controls.Add(Me.removeLink)
        Me.transcodeTableFlowPanel.Controls.Add(Me.toMp4Link)
        Me.transcodeTableFlowPanel.Controls.Add(Me.toMkvLink)
        Me.transcodeTableFlowPanel.Controls.Add(Me.label3)
        Me.transcodeTableFlowPanel.Controls.Add(Me.mergeLink)
        Me.transcodeTableFlowPanel.Controls.Add(Me.mpeg2TsFixLink)
        Me.transcodeTableFlowPanel.Controls.Add(Me.mpeg4FixLink)
        Me.transcodeTableFlowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.transcodeTableFlowPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.transcodeTableFlowPanel.Name = "transcodeTableFlowPanel"
        Me.transcodeTableFlowPanel.TabIndex = 0
        Me.addLink.AutoSize = True
        Me.addLink.Name = "addLink"
        Me.addLink.TabStop = True
        Me.addLink.Text = "Add files" & Global.Microsoft.VisualBasic.ChrW(8230)
        Me.removeLink.AutoSize = True
        Me.removeLink.Name = "removeLink"
        Me.removeLink.TabStop = True
        Me.removeLink.Text = "Remove"
        Me.toMp4Link.AutoSize = True
        Me.toMp4Link.Name = "toMp4Link"
        Me.toMp4Link.TabStop = True
        Me.toMp4Link.Text = "To MP4"
        Me.toMkvLink.AutoSize = True
        Me.toMkvLink.Name = "toMkvLink"
        Me.toMkvLink.TabStop = True
        Me.toMkvLink.Text = "To MKV"
        Me.label3.AutoSize = True
        Me.label3.Name = "label3"
        Me.label3.Text = "|"
        Me.mergeLink.AutoSize = True
        Me.mergeLink.Name = "mergeLink"
        Me.mergeLink.TabStop = True
        Me.mergeLink.Text = "Merge"
        Me.mpeg2TsFixLink.AutoSize = True
        Me.mpeg2TsFixLink.Name = "mpeg2TsFixLink"
        Me.mpeg2TsFixLink.TabStop = True
        Me.mpeg2TsFixLink.Text = "Repair MPEG-TS"
        Me.mpeg4FixLink.AutoSize = True
        Me.mpeg4FixLink.Name = "mpeg4FixLink"
        Me.mpeg4FixLink.TabStop = True
        Me.mpeg4FixLink.Text = "Repair MP4"
        Me.panel2.Controls.Add(Me.transcodeListView)
        Me.panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.panel2.Name = "panel2"
        Me.panel2.TabIndex = 1
        Me.transcodeListView.AllowDrop = True
        Me.transcodeListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.transcodeColumn4, Me.transcodeColumn5, Me.transcodeColumn6, Me.transcodeColumn7, Me.transcodeColumn8, Me.transcodeColumn9, Me.transcodeColumn10, Me.column11, Me.column12})
        Me.transcodeListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.transcodeListView.FullRowSelect = True
        Me.transcodeListView.HideSelection = False
        Me.transcodeListView.Name = "transcodeListView"
        Me.transcodeListView.TabIndex = 0
        Me.transcodeListView.View = System.Windows.Forms.View.Details
        Me.transcodeColumn4.Text = "File"
        Me.transcodeColumn4.Width = 220
        Me.transcodeColumn5.Text = "Status"
        Me.transcodeColumn5.Width = 100
        Me.transcodeColumn6.Text = "Duration"
        Me.transcodeColumn6.Width = 70
        Me.transcodeColumn7.Text = "Video"
        Me.transcodeColumn8.Text = "Bitrate"
        Me.transcodeColumn9.Text = "Audio"
        Me.transcodeColumn10.Text = "Frame rate"
        Me.column11.Text = "Subtitles"
        Me.column12.Text = "Total bitrate"
        Me.recordingsTab.Controls.Add(Me.tableLayoutPanel4)
        Me.recordingsTab.Name = "recordingsTab"
        Me.recordingsTab.Text = "Recordings"
        Me.recordingsTab.UseVisualStyleBackColor = True
        Me.tableLayoutPanel4.ColumnCount = 1
        Me.tableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel4.Controls.Add(Me.toolbarFlowPanel, 0, 0)
        Me.tableLayoutPanel4.Controls.Add(Me.tableLayoutPanel5, 0, 1)
        Me.tableLayoutPanel4.Controls.Add(Me.liveRecordsPanel, 0, 2)
        Me.tableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel4.Name = "tableLayoutPanel4"
        Me.tableLayoutPanel4.RowCount = 3
        Me.tableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel4.TabIndex = 0
        Me.toolbarFlowPanel.AutoSize = True
        Me.toolbarFlowPanel.Controls.Add(Me.openRecordingDirLink)
        Me.toolbarFlowPanel.Controls.Add(Me.label32)
        Me.toolbarFlowPanel.Controls.Add(Me.epgLink)
        Me.toolbarFlowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolbarFlowPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.toolbarFlowPanel.Name = "toolbarFlowPanel"
        Me.toolbarFlowPanel.TabIndex = 0
        Me.openRecordingDirLink.AutoSize = True
        Me.openRecordingDirLink.Name = "openRecordingDirLink"
        Me.openRecordingDirLink.TabStop = True
        Me.openRecordingDirLink.Text = "Open folder"
        Me.label32.AutoSize = True
        Me.label32.Name = "label32"
        Me.label32.Text = "|"
        Me.epgLink.AutoSize = True
        Me.epgLink.Name = "epgLink"
        Me.epgLink.TabStop = True
        Me.epgLink.Text = "TV guide"
        Me.tableLayoutPanel5.AutoSize = True
        Me.tableLayoutPanel5.ColumnCount = 6
        Me.tableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.tableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.tableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.tableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.tableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 17.0!))
        Me.tableLayoutPanel5.Controls.Add(Me.label8, 0, 0)
        Me.tableLayoutPanel5.Controls.Add(Me.label9, 1, 0)
        Me.tableLayoutPanel5.Controls.Add(Me.label10, 2, 0)
        Me.tableLayoutPanel5.Controls.Add(Me.label11, 3, 0)
        Me.tableLayoutPanel5.Controls.Add(Me.label12, 4, 0)
        Me.tableLayoutPanel5.Controls.Add(Me.recordLineRightPaddingLabel, 5, 0)
        Me.tableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel5.Name = "tableLayoutPanel5"
        Me.tableLayoutPanel5.RowCount = 1
        Me.tableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel5.TabIndex = 1
        Me.label8.AutoSize = True
        Me.label8.Name = "label8"
        Me.label8.Text = "Channel"
        Me.label9.AutoSize = True
        Me.label9.Name = "label9"
        Me.label9.Text = "Programme"
        Me.label10.AutoSize = True
        Me.label10.Name = "label10"
        Me.label10.Text = "Start"
        Me.label11.AutoSize = True
        Me.label11.Name = "label11"
        Me.label11.Text = "End"
        Me.label12.AutoSize = True
        Me.label12.Name = "label12"
        Me.label12.Text = "Status"
        Me.recordLineRightPaddingLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.recordLineRightPaddingLabel.Name = "recordLineRightPaddingLabel"
        Me.liveRecordsPanel.AutoScroll = True
        Me.liveRecordsPanel.ColumnCount = 6
        Me.liveRecordsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.liveRecordsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.liveRecordsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.liveRecordsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.liveRecordsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.liveRecordsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 17.0!))
        Me.liveRecordsPanel.Controls.Add(Me.noRecordsLabel, 0, 0)
        Me.liveRecordsPanel.Controls.Add(Me.label13, 0, 1)
        Me.liveRecordsPanel.Controls.Add(Me.label14, 1, 1)
        Me.liveRecordsPanel.Controls.Add(Me.label15, 2, 1)
        Me.liveRecordsPanel.Controls.Add(Me.label16, 3, 1)
        Me.liveRecordsPanel.Controls.Add(Me.label17, 4, 1)
        Me.liveRecordsPanel.Controls.Add(Me.label18, 5, 1)
        Me.liveRecordsPanel.Controls.Add(Me.label19, 0, 2)
        Me.liveRecordsPanel.Controls.Add(Me.label20, 1, 2)
        Me.liveRecordsPanel.Controls.Add(Me.label21, 2, 2)
        Me.liveRecordsPanel.Controls.Add(Me.Label22, 3, 2)
        Me.liveRecordsPanel.Controls.Add(Me.label23, 4, 2)
        Me.liveRecordsPanel.Controls.Add(Me.label24, 5, 2)
        Me.liveRecordsPanel.Controls.Add(Me.label25, 0, 3)
        Me.liveRecordsPanel.Controls.Add(Me.label26, 1, 3)
        Me.liveRecordsPanel.Controls.Add(Me.label27, 2, 3)
        Me.liveRecordsPanel.Controls.Add(Me.label28, 3, 3)
        Me.liveRecordsPanel.Controls.Add(Me.label29, 4, 3)
        Me.liveRecordsPanel.Controls.Add(Me.label30, 5, 3)
        Me.liveRecordsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.liveRecordsPanel.Name = "liveRecordsPanel"
        Me.liveRecordsPanel.RowCount = 5
        Me.liveRecordsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.liveRecordsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.liveRecordsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.liveRecordsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.liveRecordsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.liveRecordsPanel.SetColumnSpan(Me.noRecordsLabel, 6)
        Me.liveRecordsPanel.TabIndex = 2
        Me.noRecordsLabel.AutoSize = True
        Me.noRecordsLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.noRecordsLabel.Name = "noRecordsLabel"
        Me.noRecordsLabel.Text = "No recordings."
        Me.noRecordsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.label13.AutoSize = True
        Me.label13.Name = "label13"
        Me.label14.AutoSize = True
        Me.label14.Name = "label14"
        Me.label15.AutoSize = True
        Me.label15.Name = "label15"
        Me.label16.AutoSize = True
        Me.label16.Name = "label16"
        Me.label17.AutoSize = True
        Me.label17.Name = "label17"
        Me.label18.AutoSize = True
        Me.label18.Name = "label18"
        Me.label19.AutoSize = True
        Me.label19.Name = "label19"
        Me.label20.AutoSize = True
        Me.label20.Name = "label20"
        Me.label21.AutoSize = True
        Me.label21.Name = "label21"
        Me.Label22.AutoSize = True
        Me.Label22.Name = "Label22"
        Me.label23.AutoSize = True
        Me.label23.Name = "label23"
        Me.label24.AutoSize = True
        Me.label24.Name = "label24"
        Me.label25.AutoSize = True
        Me.label25.Name = "label25"
        Me.label26.AutoSize = True
        Me.label26.Name = "label26"
        Me.label27.AutoSize = True
        Me.label27.Name = "label27"
        Me.label28.AutoSize = True
        Me.label28.Name = "label28"
        Me.label29.AutoSize = True
        Me.label29.Name = "label29"
        Me.label30.AutoSize = True
        Me.label30.Name = "label30"
        Me.statusTab.Controls.Add(Me.tableLayoutPanel1)
        Me.statusTab.Name = "statusTab"
        Me.statusTab.Text = "Status"
        Me.statusTab.UseVisualStyleBackColor = True
        Me.statusGridView.AllowUserToAddRows = False
        Me.statusGridView.AllowUserToDeleteRows = False
        Me.statusGridView.AllowUserToResizeRows = False
        Me.statusGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.statusGridView.BackgroundColor = System.Drawing.SystemColors.Window
        Me.statusGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.statusGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.statusColumn1, Me.statusColumn2})
        Me.statusGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.statusGridView.Name = "statusGridView"
        Me.statusGridView.ReadOnly = True
        Me.statusGridView.RowHeadersVisible = False
        Me.statusGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.statusGridView.TabIndex = 1
        Me.statusColumn1.HeaderText = "Check"
        Me.statusColumn1.Name = "statusColumn1"
        Me.statusColumn1.ReadOnly = True
        Me.statusColumn2.HeaderText = "Result"
        Me.statusColumn2.Name = "statusColumn2"
        Me.statusColumn2.ReadOnly = True
        Me.label6.AutoSize = True
        Me.label6.Name = "label6"
        Me.label6.Text = "Connection checks:"
        Me.label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label7.AutoSize = True
        Me.label7.Name = "label7"
        Me.label7.Text = "When the downloads are done:"
        Me.computerStateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.computerStateComboBox.Items.AddRange(New Object() {"Do nothing", "Sleep", "Shut down"})
        Me.computerStateComboBox.Name = "computerStateComboBox"
        Me.computerStateComboBox.TabIndex = 2
        Me.proxyLabel.AutoSize = True
        Me.proxyLabel.Name = "proxyLabel"
        Me.tableLayoutPanel1.ColumnCount = 2
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel1.Controls.Add(Me.label6, 0, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.statusGridView, 0, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.label7, 0, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.computerStateComboBox, 1, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.proxyLabel, 0, 3)
        Me.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 4
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.SetColumnSpan(Me.label6, 2)
        Me.tableLayoutPanel1.SetColumnSpan(Me.statusGridView, 2)
        Me.tableLayoutPanel1.SetColumnSpan(Me.proxyLabel, 2)
        Me.tableLayoutPanel1.TabIndex = 0
        Me.aboutTab.Controls.Add(Me.tableLayoutPanel2)
        Me.aboutTab.Name = "aboutTab"
        Me.aboutTab.Text = "About"
        Me.aboutTab.UseVisualStyleBackColor = True
        Me.tableLayoutPanel2.ColumnCount = 1
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel2.Controls.Add(Me.lblVersion, 0, 0)
        Me.tableLayoutPanel2.Controls.Add(Me.linkLabel1, 0, 1)
        Me.tableLayoutPanel2.Controls.Add(Me.donatePictureBox, 0, 2)
        Me.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel2.Name = "tableLayoutPanel2"
        Me.tableLayoutPanel2.Padding = New System.Windows.Forms.Padding(6)
        Me.tableLayoutPanel2.RowCount = 4
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel2.TabIndex = 0
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Name = "lblVersion"
        Me.linkLabel1.AutoSize = True
        Me.linkLabel1.Name = "linkLabel1"
        Me.linkLabel1.TabStop = True
        Me.linkLabel1.Text = "Check for updates"
        Me.donatePictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.donatePictureBox.Name = "donatePictureBox"
        Me.donatePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.donatePictureBox.TabStop = False
        Me.tableLayoutPanel3.AutoSize = True
        Me.tableLayoutPanel3.ColumnCount = 5
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel3.Controls.Add(Me.watchButton, 0, 0)
        Me.tableLayoutPanel3.Controls.Add(Me.downloadButton, 1, 0)
        Me.tableLayoutPanel3.Controls.Add(Me.saveProgramInfosButton, 2, 0)
        Me.tableLayoutPanel3.Controls.Add(Me.label5, 3, 0)
        Me.tableLayoutPanel3.Controls.Add(Me.optionsButton, 4, 0)
        Me.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tableLayoutPanel3.Name = "tableLayoutPanel3"
        Me.tableLayoutPanel3.Padding = New System.Windows.Forms.Padding(3)
        Me.tableLayoutPanel3.RowCount = 1
        Me.tableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel3.TabIndex = 1
        Me.watchButton.AutoSize = True
        Me.watchButton.Enabled = False
        Me.watchButton.Name = "watchButton"
        Me.watchButton.Size = New System.Drawing.Size(100, 28)
        Me.watchButton.TabIndex = 0
        Me.watchButton.Text = "Watch"
        Me.downloadButton.AutoSize = True
        Me.downloadButton.Enabled = False
        Me.downloadButton.Name = "downloadButton"
        Me.downloadButton.Size = New System.Drawing.Size(100, 28)
        Me.downloadButton.TabIndex = 1
        Me.downloadButton.Text = "Download"
        Me.downloadButton.UseVisualStyleBackColor = True
        Me.saveProgramInfosButton.AutoSize = True
        Me.saveProgramInfosButton.Enabled = False
        Me.saveProgramInfosButton.Name = "saveProgramInfosButton"
        Me.saveProgramInfosButton.Size = New System.Drawing.Size(100, 28)
        Me.saveProgramInfosButton.TabIndex = 2
        Me.saveProgramInfosButton.Text = "Save summary"
        Me.saveProgramInfosButton.UseVisualStyleBackColor = True
        Me.label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label5.Name = "label5"
        Me.optionsButton.AutoSize = True
        Me.optionsButton.Name = "optionsButton"
        Me.optionsButton.Size = New System.Drawing.Size(100, 28)
        Me.optionsButton.TabIndex = 3
        Me.optionsButton.Text = "Options"
        Me.optionsButton.UseVisualStyleBackColor = True
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.verticalSplitter)
        Me.MinimumSize = New System.Drawing.Size(800, 520)
        Me.Name = "Main"
        Me.Text = Application.ProductName
        CType(Me.loadingPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.donatePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.verticalSplitter.Panel1.ResumeLayout(False)
        Me.verticalSplitter.Panel1.PerformLayout()
        Me.verticalSplitter.Panel2.ResumeLayout(False)
        Me.verticalSplitter.Panel2.PerformLayout()
        Me.verticalSplitter.ResumeLayout(False)
        Me.horizontalSplitter.Panel1.ResumeLayout(False)
        Me.horizontalSplitter.Panel1.PerformLayout()
        Me.horizontalSplitter.Panel2.ResumeLayout(False)
        Me.horizontalSplitter.Panel2.PerformLayout()
        Me.horizontalSplitter.ResumeLayout(False)
        Me.horizontalButtonsPanel.ResumeLayout(False)
        Me.horizontalButtonsPanel.PerformLayout()
        Me.categoriesTablePanel.ResumeLayout(False)
        Me.categoriesTablePanel.PerformLayout()
        Me.commandsFlowPanel.ResumeLayout(False)
        Me.commandsFlowPanel.PerformLayout()
        Me.customUrlPanel.ResumeLayout(False)
        Me.customUrlPanel.PerformLayout()
        Me.customUrlTablePanel.ResumeLayout(False)
        Me.customUrlTablePanel.PerformLayout()
        Me.tableLayoutPanel6.ResumeLayout(False)
        Me.tableLayoutPanel6.PerformLayout()
        Me.mmsHlsTablePanel.ResumeLayout(False)
        Me.mmsHlsTablePanel.PerformLayout()
        Me.customProviderTablePanel.ResumeLayout(False)
        Me.customProviderTablePanel.PerformLayout()
        Me.customProviderFlowPanel.ResumeLayout(False)
        Me.customProviderFlowPanel.PerformLayout()
        Me.mainTabControl.ResumeLayout(False)
        Me.downloadsTab.ResumeLayout(False)
        Me.downloadsTab.PerformLayout()
        Me.downloadsTablePanel.ResumeLayout(False)
        Me.downloadsTablePanel.PerformLayout()
        Me.downloadsTableFlowPanel.ResumeLayout(False)
        Me.downloadsTableFlowPanel.PerformLayout()
        Me.conversionTab.ResumeLayout(False)
        Me.conversionTab.PerformLayout()
        Me.transcodeTablePanel.ResumeLayout(False)
        Me.transcodeTablePanel.PerformLayout()
        Me.transcodeTableFlowPanel.ResumeLayout(False)
        Me.transcodeTableFlowPanel.PerformLayout()
        Me.panel2.ResumeLayout(False)
        Me.panel2.PerformLayout()
        Me.recordingsTab.ResumeLayout(False)
        Me.recordingsTab.PerformLayout()
        Me.tableLayoutPanel4.ResumeLayout(False)
        Me.tableLayoutPanel4.PerformLayout()
        Me.toolbarFlowPanel.ResumeLayout(False)
        Me.toolbarFlowPanel.PerformLayout()
        Me.tableLayoutPanel5.ResumeLayout(False)
        Me.tableLayoutPanel5.PerformLayout()
        Me.liveRecordsPanel.ResumeLayout(False)
        Me.liveRecordsPanel.PerformLayout()
        Me.statusTab.ResumeLayout(False)
        Me.statusTab.PerformLayout()
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.tableLayoutPanel1.PerformLayout()
        Me.aboutTab.ResumeLayout(False)
        Me.aboutTab.PerformLayout()
        Me.tableLayoutPanel2.ResumeLayout(False)
        Me.tableLayoutPanel2.PerformLayout()
        Me.tableLayoutPanel3.ResumeLayout(False)
        Me.tableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

End Class
