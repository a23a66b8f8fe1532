<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Options))
    Me.OkButton = New System.Windows.Forms.Button()
    Me.CancelButton = New System.Windows.Forms.Button()
    Me.DownloadDirBrowser = New System.Windows.Forms.FolderBrowserDialog()
    Me.OverallTablePanel = New System.Windows.Forms.TableLayoutPanel()
    Me.ExpandablePanel5 = New CollapsibleGroupPanel()
    Me.ProxyFieldsPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.ProxyTypeLabel = New System.Windows.Forms.Label()
    Me.ProxyInfoPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.ProxyPortLabel = New System.Windows.Forms.Label()
    Me.ProxyUsernameTextBox = New System.Windows.Forms.TextBox()
    Me.ProxyAddressTextBox = New System.Windows.Forms.TextBox()
    Me.ProxyHostLabel = New System.Windows.Forms.Label()
    Me.ProxyUsernameLabel = New System.Windows.Forms.Label()
    Me.ProxyPortNumericUpDown = New System.Windows.Forms.NumericUpDown()
    Me.ProxyPasswordLabel = New System.Windows.Forms.Label()
    Me.ProxyPasswordTextBox = New System.Windows.Forms.TextBox()
    Me.ProxyHeaderLabel = New System.Windows.Forms.Label()
    Me.ProxyTypeComboBox = New System.Windows.Forms.ComboBox()
    Me.ProxyTestPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.ProxyTestUrlTextBox = New System.Windows.Forms.TextBox()
    Me.ProxyTestUrlLabel = New System.Windows.Forms.Label()
    Me.TestProxyButton = New System.Windows.Forms.Button()
    Me.ExpandablePanel1 = New CollapsibleGroupPanel()
    Me.PartSkuContentPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.SectionLabel1 = New System.Windows.Forms.Label()
    Me.ClosedCaptionsCheckBox = New System.Windows.Forms.CheckBox()
    Me.SkuWarningPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.SkuWarningLabel = New System.Windows.Forms.Label()
    Me.WarningIconPictureBox = New System.Windows.Forms.PictureBox()
    Me.SkuSelectComboBox = New System.Windows.Forms.ComboBox()
    Me.ExpandablePanel2 = New CollapsibleGroupPanel()
    Me.PartDownloadContentPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.DownloadDirLabel = New System.Windows.Forms.Label()
    Me.FilenameLabel = New System.Windows.Forms.Label()
    Me.CustomFilenameCheckBox = New System.Windows.Forms.CheckBox()
    Me.CustomFilenameFormatTextBox = New System.Windows.Forms.TextBox()
    Me.PathSeparatorHelpButton = New System.Windows.Forms.Button()
    Me.DownloadDirTextBox = New System.Windows.Forms.TextBox()
    Me.BrowseDownloadDirButton = New System.Windows.Forms.Button()
    Me.ChannelFoldersCheckBox = New System.Windows.Forms.CheckBox()
    Me.FilenameHintLabel = New System.Windows.Forms.Label()
    Me.UseAsciiCheckBox = New System.Windows.Forms.CheckBox()
    Me.AutoTranscodeComboBox = New System.Windows.Forms.ComboBox()
    Me.AutoTranscodeLabel = New System.Windows.Forms.Label()
    Me.DisableTaskbarFlashingCheckBox = New System.Windows.Forms.CheckBox()
    Me.ExpandablePanel3 = New CollapsibleGroupPanel()
    Me.PartPlayerContentPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.PlayersHintLabel = New System.Windows.Forms.Label()
    Me.PlayersIntroLabel = New System.Windows.Forms.Label()
    Me.PlayersPanel = New System.Windows.Forms.Panel()
    Me.PlayerList = New PlayerButtonPanel()
    Me.FooterLinks = New PaddedTexturedFlowPanel()
    Me.AddPlayerLink = New ActionLinkLabel()
    Me.RemovePlayerLink = New ActionLinkLabel()
    Me.SeparatorLabel1 = New System.Windows.Forms.Label()
    Me.PlayerUpLink = New ActionLinkLabel()
    Me.PlayerDownLink = New ActionLinkLabel()
    Me.SeparatorLabel2 = New System.Windows.Forms.Label()
    Me.SetDefaultLink = New ActionLinkLabel()
    Me.EnableAdblockCheckBox = New System.Windows.Forms.CheckBox()
    Me.ExpandablePanel4 = New CollapsibleGroupPanel()
    Me.DoubleClickToWatchCheckBox = New System.Windows.Forms.CheckBox()
    Me.FooterTablePanel = New System.Windows.Forms.TableLayoutPanel()
    Me.HiddenButton = New System.Windows.Forms.Button()
    Me.OverallTablePanel.SuspendLayout()
    Me.ExpandablePanel5.SuspendLayout()
    Me.ProxyFieldsPanel.SuspendLayout()
    Me.ProxyInfoPanel.SuspendLayout()
    CType(Me.ProxyPortNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ProxyTestPanel.SuspendLayout()
    Me.ExpandablePanel1.SuspendLayout()
    Me.PartSkuContentPanel.SuspendLayout()
    Me.SkuWarningPanel.SuspendLayout()
    CType(Me.WarningIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ExpandablePanel2.SuspendLayout()
    Me.PartDownloadContentPanel.SuspendLayout()
    Me.ExpandablePanel3.SuspendLayout()
    Me.PartPlayerContentPanel.SuspendLayout()
    Me.PlayersPanel.SuspendLayout()
    Me.FooterLinks.SuspendLayout()
    Me.ExpandablePanel4.SuspendLayout()
    Me.FooterTablePanel.SuspendLayout()
    Me.SuspendLayout()
    '
    'OkButton
    '
    Me.OkButton.AutoSize = True
    Me.OkButton.Location = New System.Drawing.Point(455, 13)
    Me.OkButton.Name = "OkButton"
    Me.OkButton.Size = New System.Drawing.Size(80, 26)
    Me.OkButton.TabIndex = 47
    Me.OkButton.Text = "OK"
    Me.OkButton.UseVisualStyleBackColor = True
    '
    'CancelButton
    '
    Me.CancelButton.AutoSize = True
    Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.CancelButton.Location = New System.Drawing.Point(541, 13)
    Me.CancelButton.Name = "CancelButton"
    Me.CancelButton.Size = New System.Drawing.Size(80, 26)
    Me.CancelButton.TabIndex = 48
    Me.CancelButton.Text = "Cancel"
    Me.CancelButton.UseVisualStyleBackColor = True
    '
    'DownloadDirBrowser
    '
    Me.DownloadDirBrowser.Description = "Wähle das Basisverzeichnis, in dem neue Downloads gespeichert werden."
    '
    'OverallTablePanel
    '
    Me.OverallTablePanel.AutoSize = True
    Me.OverallTablePanel.ColumnCount = 1
    Me.OverallTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.OverallTablePanel.Controls.Add(Me.ExpandablePanel5, 0, 4)
    Me.OverallTablePanel.Controls.Add(Me.ExpandablePanel1, 0, 1)
    Me.OverallTablePanel.Controls.Add(Me.ExpandablePanel2, 0, 3)
    Me.OverallTablePanel.Controls.Add(Me.ExpandablePanel3, 0, 2)
    Me.OverallTablePanel.Controls.Add(Me.ExpandablePanel4, 0, 0)
    Me.OverallTablePanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.OverallTablePanel.Location = New System.Drawing.Point(0, 0)
    Me.OverallTablePanel.Name = "OverallTablePanel"
    Me.OverallTablePanel.Padding = New System.Windows.Forms.Padding(8, 9, 8, 0)
    Me.OverallTablePanel.RowCount = 6
    Me.OverallTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.OverallTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.OverallTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.OverallTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.OverallTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.OverallTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.OverallTablePanel.Size = New System.Drawing.Size(634, 816)
    Me.OverallTablePanel.TabIndex = 54
    '
    'ExpandablePanel5
    '
    Me.ExpandablePanel5.AutoSize = True
    Me.ExpandablePanel5.ColumnCount = 1
    Me.ExpandablePanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.Controls.Add(Me.ProxyFieldsPanel, 0, 1)
    Me.ExpandablePanel5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpandablePanel5.Location = New System.Drawing.Point(8, 611)
    Me.ExpandablePanel5.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
    Me.ExpandablePanel5.Name = "ExpandablePanel5"
    Me.ExpandablePanel5.RowCount = 2
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel5.Size = New System.Drawing.Size(618, 225)
    Me.ExpandablePanel5.TabIndex = 5
    Me.ExpandablePanel5.TabStop = True
    Me.ExpandablePanel5.SetLabelText("Proxy")
    '
    'ProxyFieldsPanel
    '
    Me.ProxyFieldsPanel.AutoSize = True
    Me.ProxyFieldsPanel.BackColor = System.Drawing.Color.White
    Me.ProxyFieldsPanel.ColumnCount = 1
    Me.ProxyFieldsPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ProxyFieldsPanel.Controls.Add(Me.ProxyTypeLabel, 0, 0)
    Me.ProxyFieldsPanel.Controls.Add(Me.ProxyInfoPanel, 0, 2)
    Me.ProxyFieldsPanel.Controls.Add(Me.ProxyTypeComboBox, 0, 1)
    Me.ProxyFieldsPanel.Controls.Add(Me.ProxyTestPanel, 0, 3)
    Me.ProxyFieldsPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyFieldsPanel.Location = New System.Drawing.Point(16, 36)
    Me.ProxyFieldsPanel.Margin = New System.Windows.Forms.Padding(16, 0, 0, 0)
    Me.ProxyFieldsPanel.Name = "ProxyFieldsPanel"
    Me.ProxyFieldsPanel.RowCount = 5
    Me.ProxyFieldsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyFieldsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyFieldsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyFieldsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyFieldsPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.ProxyFieldsPanel.Size = New System.Drawing.Size(602, 189)
    Me.ProxyFieldsPanel.TabIndex = 64
    '
    'ProxyTypeLabel
    '
    Me.ProxyTypeLabel.AutoSize = True
    Me.ProxyTypeLabel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyTypeLabel.Location = New System.Drawing.Point(3, 0)
    Me.ProxyTypeLabel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 5)
    Me.ProxyTypeLabel.Name = "ProxyTypeLabel"
    Me.ProxyTypeLabel.Size = New System.Drawing.Size(596, 26)
    Me.ProxyTypeLabel.TabIndex = 4
    Me.ProxyTypeLabel.Text = resources.GetString("Label11.Text")
    '
    'ProxyInfoPanel
    '
    Me.ProxyInfoPanel.AutoSize = True
    Me.ProxyInfoPanel.ColumnCount = 5
    Me.ProxyInfoPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ProxyInfoPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ProxyInfoPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.ProxyInfoPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ProxyInfoPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyPortLabel, 0, 2)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyUsernameTextBox, 4, 1)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyAddressTextBox, 1, 1)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyHostLabel, 0, 1)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyUsernameLabel, 3, 1)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyPortNumericUpDown, 1, 2)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyPasswordLabel, 3, 2)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyPasswordTextBox, 4, 2)
    Me.ProxyInfoPanel.Controls.Add(Me.ProxyHeaderLabel, 0, 0)
    Me.ProxyInfoPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyInfoPanel.Location = New System.Drawing.Point(3, 66)
    Me.ProxyInfoPanel.Margin = New System.Windows.Forms.Padding(3, 8, 4, 8)
    Me.ProxyInfoPanel.Name = "ProxyInfoPanel"
    Me.ProxyInfoPanel.RowCount = 3
    Me.ProxyInfoPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyInfoPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyInfoPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyInfoPanel.Size = New System.Drawing.Size(595, 64)
    Me.ProxyInfoPanel.TabIndex = 63
    '
    'ProxyPortLabel
    '
    Me.ProxyPortLabel.AutoSize = True
    Me.ProxyPortLabel.Dock = System.Windows.Forms.DockStyle.Right
    Me.ProxyPortLabel.Location = New System.Drawing.Point(7, 47)
    Me.ProxyPortLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
    Me.ProxyPortLabel.Name = "ProxyPortLabel"
    Me.ProxyPortLabel.Size = New System.Drawing.Size(32, 17)
    Me.ProxyPortLabel.TabIndex = 5
    Me.ProxyPortLabel.Text = "Gr&öße:"
    Me.ProxyPortLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'ProxyUsernameTextBox
    '
    Me.ProxyUsernameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyUsernameTextBox.Location = New System.Drawing.Point(377, 21)
    Me.ProxyUsernameTextBox.Margin = New System.Windows.Forms.Padding(0)
    Me.ProxyUsernameTextBox.Name = "ProxyUsernameTextBox"
    Me.ProxyUsernameTextBox.Size = New System.Drawing.Size(218, 20)
    Me.ProxyUsernameTextBox.TabIndex = 2
    '
    'ProxyAddressTextBox
    '
    Me.ProxyAddressTextBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyAddressTextBox.Location = New System.Drawing.Point(42, 21)
    Me.ProxyAddressTextBox.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
    Me.ProxyAddressTextBox.Name = "ProxyAddressTextBox"
    Me.ProxyAddressTextBox.Size = New System.Drawing.Size(218, 20)
    Me.ProxyAddressTextBox.TabIndex = 0
    '
    'ProxyHostLabel
    '
    Me.ProxyHostLabel.AutoSize = True
    Me.ProxyHostLabel.Dock = System.Windows.Forms.DockStyle.Right
    Me.ProxyHostLabel.Location = New System.Drawing.Point(3, 24)
    Me.ProxyHostLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
    Me.ProxyHostLabel.Name = "ProxyHostLabel"
    Me.ProxyHostLabel.Size = New System.Drawing.Size(36, 20)
    Me.ProxyHostLabel.TabIndex = 1
    Me.ProxyHostLabel.Text = "&Host:"
    Me.ProxyHostLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'ProxyUsernameLabel
    '
    Me.ProxyUsernameLabel.AutoSize = True
    Me.ProxyUsernameLabel.Dock = System.Windows.Forms.DockStyle.Right
    Me.ProxyUsernameLabel.Location = New System.Drawing.Point(283, 24)
    Me.ProxyUsernameLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
    Me.ProxyUsernameLabel.Name = "ProxyUsernameLabel"
    Me.ProxyUsernameLabel.Size = New System.Drawing.Size(91, 20)
    Me.ProxyUsernameLabel.TabIndex = 3
    Me.ProxyUsernameLabel.Text = "Wenn &fertig:"
    '
    'ProxyPortNumericUpDown
    '
    Me.ProxyPortNumericUpDown.AutoSize = True
    Me.ProxyPortNumericUpDown.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyPortNumericUpDown.Location = New System.Drawing.Point(42, 44)
    Me.ProxyPortNumericUpDown.Margin = New System.Windows.Forms.Padding(0)
    Me.ProxyPortNumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
    Me.ProxyPortNumericUpDown.Minimum = New Decimal(New Integer() {80, 0, 0, 0})
    Me.ProxyPortNumericUpDown.Name = "ProxyPortNumericUpDown"
    Me.ProxyPortNumericUpDown.Size = New System.Drawing.Size(218, 20)
    Me.ProxyPortNumericUpDown.TabIndex = 1
    Me.ProxyPortNumericUpDown.Value = New Decimal(New Integer() {80, 0, 0, 0})
    '
    'ProxyPasswordLabel
    '
    Me.ProxyPasswordLabel.AutoSize = True
    Me.ProxyPasswordLabel.Dock = System.Windows.Forms.DockStyle.Right
    Me.ProxyPasswordLabel.Location = New System.Drawing.Point(297, 47)
    Me.ProxyPasswordLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
    Me.ProxyPasswordLabel.Name = "ProxyPasswordLabel"
    Me.ProxyPasswordLabel.Size = New System.Drawing.Size(77, 17)
    Me.ProxyPasswordLabel.TabIndex = 6
    Me.ProxyPasswordLabel.Text = "Fortschritt:"
    '
    'ProxyPasswordTextBox
    '
    Me.ProxyPasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyPasswordTextBox.Location = New System.Drawing.Point(377, 44)
    Me.ProxyPasswordTextBox.Margin = New System.Windows.Forms.Padding(0)
    Me.ProxyPasswordTextBox.Name = "ProxyPasswordTextBox"
    Me.ProxyPasswordTextBox.Size = New System.Drawing.Size(218, 20)
    Me.ProxyPasswordTextBox.TabIndex = 3
    '
    'ProxyHeaderLabel
    '
    Me.ProxyHeaderLabel.AutoSize = True
    Me.ProxyInfoPanel.SetColumnSpan(Me.ProxyHeaderLabel, 5)
    Me.ProxyHeaderLabel.Location = New System.Drawing.Point(3, 0)
    Me.ProxyHeaderLabel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 8)
    Me.ProxyHeaderLabel.Name = "ProxyHeaderLabel"
    Me.ProxyHeaderLabel.Size = New System.Drawing.Size(342, 13)
    Me.ProxyHeaderLabel.TabIndex = 7
    Me.ProxyHeaderLabel.Text = "Eigenes Format für den Dateinamen verwenden:"
    '
    'ProxyTypeComboBox
    '
    Me.ProxyTypeComboBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.ProxyTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ProxyTypeComboBox.FormattingEnabled = True
    Me.ProxyTypeComboBox.Items.AddRange(New Object() {"Proxy des Systems verwenden", "HTTP-Proxy verwenden", "Keinen Proxy verwenden"})
    Me.ProxyTypeComboBox.Location = New System.Drawing.Point(6, 34)
    Me.ProxyTypeComboBox.Margin = New System.Windows.Forms.Padding(6, 3, 4, 3)
    Me.ProxyTypeComboBox.Name = "ProxyTypeComboBox"
    Me.ProxyTypeComboBox.Size = New System.Drawing.Size(592, 21)
    Me.ProxyTypeComboBox.TabIndex = 1
    '
    'ProxyTestPanel
    '
    Me.ProxyTestPanel.AutoSize = True
    Me.ProxyTestPanel.ColumnCount = 3
    Me.ProxyTestPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ProxyTestPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ProxyTestPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ProxyTestPanel.Controls.Add(Me.ProxyTestUrlTextBox, 1, 0)
    Me.ProxyTestPanel.Controls.Add(Me.ProxyTestUrlLabel, 0, 0)
    Me.ProxyTestPanel.Controls.Add(Me.TestProxyButton, 2, 0)
    Me.ProxyTestPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyTestPanel.Location = New System.Drawing.Point(3, 146)
    Me.ProxyTestPanel.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
    Me.ProxyTestPanel.Name = "ProxyTestPanel"
    Me.ProxyTestPanel.RowCount = 1
    Me.ProxyTestPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ProxyTestPanel.Size = New System.Drawing.Size(596, 23)
    Me.ProxyTestPanel.TabIndex = 5
    '
    'ProxyTestUrlTextBox
    '
    Me.ProxyTestUrlTextBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProxyTestUrlTextBox.Location = New System.Drawing.Point(210, 1)
    Me.ProxyTestUrlTextBox.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
    Me.ProxyTestUrlTextBox.Name = "ProxyTestUrlTextBox"
    Me.ProxyTestUrlTextBox.Size = New System.Drawing.Size(271, 20)
    Me.ProxyTestUrlTextBox.TabIndex = 2
    Me.ProxyTestUrlTextBox.Text = "http://www.example.com/"
    '
    'ProxyTestUrlLabel
    '
    Me.ProxyTestUrlLabel.AutoSize = True
    Me.ProxyTestUrlLabel.Dock = System.Windows.Forms.DockStyle.Right
    Me.ProxyTestUrlLabel.Location = New System.Drawing.Point(3, 4)
    Me.ProxyTestUrlLabel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
    Me.ProxyTestUrlLabel.Name = "ProxyTestUrlLabel"
    Me.ProxyTestUrlLabel.Size = New System.Drawing.Size(204, 19)
    Me.ProxyTestUrlLabel.TabIndex = 65
    Me.ProxyTestUrlLabel.Text = "Verbindung testen mit der &Adresse:"
    Me.ProxyTestUrlLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'TestProxyButton
    '
    Me.TestProxyButton.AutoSize = True
    Me.TestProxyButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.TestProxyButton.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TestProxyButton.Location = New System.Drawing.Point(484, 0)
    Me.TestProxyButton.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.TestProxyButton.Name = "TestProxyButton"
    Me.TestProxyButton.Size = New System.Drawing.Size(112, 23)
    Me.TestProxyButton.TabIndex = 3
    Me.TestProxyButton.Text = "&Testen"
    Me.TestProxyButton.UseVisualStyleBackColor = True
    '
    'ExpandablePanel1
    '
    Me.ExpandablePanel1.AutoSize = True
    Me.ExpandablePanel1.ColumnCount = 1
    Me.ExpandablePanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ExpandablePanel1.Controls.Add(Me.PartSkuContentPanel, 0, 1)
    Me.ExpandablePanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpandablePanel1.Location = New System.Drawing.Point(8, 77)
    Me.ExpandablePanel1.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
    Me.ExpandablePanel1.Name = "ExpandablePanel1"
    Me.ExpandablePanel1.RowCount = 2
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ExpandablePanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ExpandablePanel1.Size = New System.Drawing.Size(618, 133)
    Me.ExpandablePanel1.TabIndex = 2
    Me.ExpandablePanel1.TabStop = True
    Me.ExpandablePanel1.SetLabelText("Download")
    '
    'PartSkuContentPanel
    '
    Me.PartSkuContentPanel.AutoSize = True
    Me.PartSkuContentPanel.ColumnCount = 1
    Me.PartSkuContentPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.PartSkuContentPanel.Controls.Add(Me.SectionLabel1, 0, 0)
    Me.PartSkuContentPanel.Controls.Add(Me.ClosedCaptionsCheckBox, 0, 3)
    Me.PartSkuContentPanel.Controls.Add(Me.SkuWarningPanel, 0, 2)
    Me.PartSkuContentPanel.Controls.Add(Me.SkuSelectComboBox, 0, 1)
    Me.PartSkuContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PartSkuContentPanel.Location = New System.Drawing.Point(16, 36)
    Me.PartSkuContentPanel.Margin = New System.Windows.Forms.Padding(16, 0, 0, 0)
    Me.PartSkuContentPanel.Name = "PartSkuContentPanel"
    Me.PartSkuContentPanel.RowCount = 4
    Me.PartSkuContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartSkuContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartSkuContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartSkuContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartSkuContentPanel.Size = New System.Drawing.Size(602, 97)
    Me.PartSkuContentPanel.TabIndex = 63
    '
    'SectionLabel1
    '
    Me.SectionLabel1.AutoSize = True
    Me.SectionLabel1.Location = New System.Drawing.Point(3, 0)
    Me.SectionLabel1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
    Me.SectionLabel1.Name = "SectionLabel1"
    Me.SectionLabel1.Size = New System.Drawing.Size(331, 13)
    Me.SectionLabel1.TabIndex = 54
    Me.SectionLabel1.Text = "Statte den Ursprung von Dokumenten in den exportierten Plylisten mit ein:"
    '
    'ClosedCaptionsCheckBox
    '
    Me.ClosedCaptionsCheckBox.AutoSize = True
    Me.ClosedCaptionsCheckBox.Location = New System.Drawing.Point(3, 80)
    Me.ClosedCaptionsCheckBox.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
    Me.ClosedCaptionsCheckBox.Name = "ClosedCaptionsCheckBox"
    Me.ClosedCaptionsCheckBox.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.ClosedCaptionsCheckBox.Size = New System.Drawing.Size(431, 17)
    Me.ClosedCaptionsCheckBox.TabIndex = 2
    Me.ClosedCaptionsCheckBox.Text = "Ersetze Videos, die als Werbung erkannt wurden, durch einen schwarzen Bildschirm"
    Me.ClosedCaptionsCheckBox.UseVisualStyleBackColor = True
    '
    'SkuWarningPanel
    '
    Me.SkuWarningPanel.AutoSize = True
    Me.SkuWarningPanel.ColumnCount = 2
    Me.SkuWarningPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.SkuWarningPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.SkuWarningPanel.Controls.Add(Me.SkuWarningLabel, 1, 0)
    Me.SkuWarningPanel.Controls.Add(Me.WarningIconPictureBox, 0, 0)
    Me.SkuWarningPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SkuWarningPanel.Location = New System.Drawing.Point(3, 49)
    Me.SkuWarningPanel.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
    Me.SkuWarningPanel.Name = "SkuWarningPanel"
    Me.SkuWarningPanel.RowCount = 1
    Me.SkuWarningPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.SkuWarningPanel.Size = New System.Drawing.Size(596, 22)
    Me.SkuWarningPanel.TabIndex = 60
    Me.SkuWarningPanel.Visible = False
    '
    'SkuWarningLabel
    '
    Me.SkuWarningLabel.AutoSize = True
    Me.SkuWarningLabel.Location = New System.Drawing.Point(25, 0)
    Me.SkuWarningLabel.Name = "SkuWarningLabel"
    Me.SkuWarningLabel.Size = New System.Drawing.Size(70, 13)
    Me.SkuWarningLabel.TabIndex = 59
    Me.SkuWarningLabel.Text = "Achtung: ..."
    '
    'WarningIconPictureBox
    '
    Me.WarningIconPictureBox.Image = ImageResources.WarningIcon()
    Me.WarningIconPictureBox.Location = New System.Drawing.Point(6, 3)
    Me.WarningIconPictureBox.Margin = New System.Windows.Forms.Padding(6, 3, 0, 3)
    Me.WarningIconPictureBox.Name = "WarningIconPictureBox"
    Me.WarningIconPictureBox.Size = New System.Drawing.Size(16, 16)
    Me.WarningIconPictureBox.TabIndex = 0
    Me.WarningIconPictureBox.TabStop = False
    '
    'SkuSelectComboBox
    '
    Me.SkuSelectComboBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.SkuSelectComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.SkuSelectComboBox.FormattingEnabled = True
    Me.SkuSelectComboBox.Items.AddRange(New Object() {"Automatisch", "Immer die beste Qualität", "Immer die niedrigste Qualität"})
    Me.SkuSelectComboBox.Location = New System.Drawing.Point(6, 19)
    Me.SkuSelectComboBox.Margin = New System.Windows.Forms.Padding(6, 3, 4, 3)
    Me.SkuSelectComboBox.Name = "SkuSelectComboBox"
    Me.SkuSelectComboBox.Size = New System.Drawing.Size(592, 21)
    Me.SkuSelectComboBox.TabIndex = 1
    '
    'ExpandablePanel2
    '
    Me.ExpandablePanel2.AutoSize = True
    Me.ExpandablePanel2.ColumnCount = 1
    Me.ExpandablePanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.Controls.Add(Me.PartDownloadContentPanel, 0, 1)
    Me.ExpandablePanel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpandablePanel2.Location = New System.Drawing.Point(8, 380)
    Me.ExpandablePanel2.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
    Me.ExpandablePanel2.Name = "ExpandablePanel2"
    Me.ExpandablePanel2.RowCount = 2
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel2.Size = New System.Drawing.Size(618, 216)
    Me.ExpandablePanel2.TabIndex = 4
    Me.ExpandablePanel2.TabStop = True
    Me.ExpandablePanel2.SetLabelText("Dateien")
    '
    'PartDownloadContentPanel
    '
    Me.PartDownloadContentPanel.AutoSize = True
    Me.PartDownloadContentPanel.ColumnCount = 3
    Me.PartDownloadContentPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.PartDownloadContentPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.PartDownloadContentPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.PartDownloadContentPanel.Controls.Add(Me.DownloadDirLabel, 0, 0)
    Me.PartDownloadContentPanel.Controls.Add(Me.FilenameLabel, 1, 5)
    Me.PartDownloadContentPanel.Controls.Add(Me.CustomFilenameCheckBox, 0, 4)
    Me.PartDownloadContentPanel.Controls.Add(Me.CustomFilenameFormatTextBox, 1, 4)
    Me.PartDownloadContentPanel.Controls.Add(Me.PathSeparatorHelpButton, 2, 4)
    Me.PartDownloadContentPanel.Controls.Add(Me.DownloadDirTextBox, 1, 0)
    Me.PartDownloadContentPanel.Controls.Add(Me.BrowseDownloadDirButton, 2, 0)
    Me.PartDownloadContentPanel.Controls.Add(Me.ChannelFoldersCheckBox, 1, 1)
    Me.PartDownloadContentPanel.Controls.Add(Me.FilenameHintLabel, 1, 2)
    Me.PartDownloadContentPanel.Controls.Add(Me.UseAsciiCheckBox, 0, 6)
    Me.PartDownloadContentPanel.Controls.Add(Me.AutoTranscodeComboBox, 1, 7)
    Me.PartDownloadContentPanel.Controls.Add(Me.AutoTranscodeLabel, 0, 7)
    Me.PartDownloadContentPanel.Controls.Add(Me.DisableTaskbarFlashingCheckBox, 0, 3)
    Me.PartDownloadContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PartDownloadContentPanel.Location = New System.Drawing.Point(16, 36)
    Me.PartDownloadContentPanel.Margin = New System.Windows.Forms.Padding(16, 0, 0, 0)
    Me.PartDownloadContentPanel.Name = "PartDownloadContentPanel"
    Me.PartDownloadContentPanel.RowCount = 8
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartDownloadContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartDownloadContentPanel.Size = New System.Drawing.Size(602, 180)
    Me.PartDownloadContentPanel.TabIndex = 46
    '
    'DownloadDirLabel
    '
    Me.DownloadDirLabel.AutoSize = True
    Me.DownloadDirLabel.Location = New System.Drawing.Point(3, 4)
    Me.DownloadDirLabel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
    Me.DownloadDirLabel.Name = "DownloadDirLabel"
    Me.DownloadDirLabel.Size = New System.Drawing.Size(190, 13)
    Me.DownloadDirLabel.TabIndex = 34
    Me.DownloadDirLabel.Text = "&Download-Verzeichnis:"
    '
    'FilenameLabel
    '
    Me.FilenameLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.FilenameLabel.AutoSize = True
    Me.PartDownloadContentPanel.SetColumnSpan(Me.FilenameLabel, 2)
    Me.FilenameLabel.ForeColor = System.Drawing.SystemColors.GrayText
    Me.FilenameLabel.Location = New System.Drawing.Point(204, 108)
    Me.FilenameLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
    Me.FilenameLabel.Name = "FilenameLabel"
    Me.FilenameLabel.Size = New System.Drawing.Size(261, 13)
    Me.FilenameLabel.TabIndex = 31
    Me.FilenameLabel.Text = "Beispiel"
    '
    'CustomFilenameCheckBox
    '
    Me.CustomFilenameCheckBox.AutoSize = True
    Me.CustomFilenameCheckBox.Location = New System.Drawing.Point(3, 82)
    Me.CustomFilenameCheckBox.Name = "CustomFilenameCheckBox"
    Me.CustomFilenameCheckBox.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.CustomFilenameCheckBox.Size = New System.Drawing.Size(195, 17)
    Me.CustomFilenameCheckBox.TabIndex = 5
    Me.CustomFilenameCheckBox.Text = "Eigener &Dateiname:"
    Me.CustomFilenameCheckBox.UseVisualStyleBackColor = True
    '
    'CustomFilenameFormatTextBox
    '
    Me.CustomFilenameFormatTextBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.CustomFilenameFormatTextBox.Location = New System.Drawing.Point(204, 80)
    Me.CustomFilenameFormatTextBox.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
    Me.CustomFilenameFormatTextBox.MaxLength = 200
    Me.CustomFilenameFormatTextBox.Name = "CustomFilenameFormatTextBox"
    Me.CustomFilenameFormatTextBox.Size = New System.Drawing.Size(314, 20)
    Me.CustomFilenameFormatTextBox.TabIndex = 6
    '
    'PathSeparatorHelpButton
    '
    Me.PathSeparatorHelpButton.AutoSize = True
    Me.PathSeparatorHelpButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.PathSeparatorHelpButton.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PathSeparatorHelpButton.Location = New System.Drawing.Point(524, 79)
    Me.PathSeparatorHelpButton.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
    Me.PathSeparatorHelpButton.Name = "PathSeparatorHelpButton"
    Me.PathSeparatorHelpButton.Size = New System.Drawing.Size(75, 23)
    Me.PathSeparatorHelpButton.TabIndex = 7
    Me.PathSeparatorHelpButton.Text = "&Zurücksetzen"
    Me.PathSeparatorHelpButton.UseVisualStyleBackColor = True
    '
    'DownloadDirTextBox
    '
    Me.DownloadDirTextBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.DownloadDirTextBox.Location = New System.Drawing.Point(204, 1)
    Me.DownloadDirTextBox.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
    Me.DownloadDirTextBox.Name = "DownloadDirTextBox"
    Me.DownloadDirTextBox.Size = New System.Drawing.Size(314, 20)
    Me.DownloadDirTextBox.TabIndex = 1
    '
    'BrowseDownloadDirButton
    '
    Me.BrowseDownloadDirButton.AutoSize = True
    Me.BrowseDownloadDirButton.Location = New System.Drawing.Point(524, 0)
    Me.BrowseDownloadDirButton.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
    Me.BrowseDownloadDirButton.Name = "BrowseDownloadDirButton"
    Me.BrowseDownloadDirButton.Size = New System.Drawing.Size(75, 23)
    Me.BrowseDownloadDirButton.TabIndex = 2
    Me.BrowseDownloadDirButton.Text = "Durchsu&chen" & Global.Microsoft.VisualBasic.ChrW(8230)
    Me.BrowseDownloadDirButton.UseVisualStyleBackColor = True
    '
    'ChannelFoldersCheckBox
    '
    Me.ChannelFoldersCheckBox.AutoSize = True
    Me.PartDownloadContentPanel.SetColumnSpan(Me.ChannelFoldersCheckBox, 2)
    Me.ChannelFoldersCheckBox.Location = New System.Drawing.Point(201, 29)
    Me.ChannelFoldersCheckBox.Margin = New System.Windows.Forms.Padding(0, 3, 3, 6)
    Me.ChannelFoldersCheckBox.Name = "ChannelFoldersCheckBox"
    Me.ChannelFoldersCheckBox.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.ChannelFoldersCheckBox.Size = New System.Drawing.Size(265, 17)
    Me.ChannelFoldersCheckBox.TabIndex = 3
    Me.ChannelFoldersCheckBox.Text = "Füge für jeden Sender einen Unterordner hinzu"
    Me.ChannelFoldersCheckBox.UseVisualStyleBackColor = True
    '
    'FilenameHintLabel
    '
    Me.FilenameHintLabel.AutoSize = True
    Me.FilenameHintLabel.Location = New System.Drawing.Point(204, 52)
    Me.FilenameHintLabel.Name = "FilenameHintLabel"
    Me.FilenameHintLabel.Size = New System.Drawing.Size(313, 1)
    Me.FilenameHintLabel.TabIndex = 41
    Me.FilenameHintLabel.Text = "Versuche zusätzliche Untertitel-Untertitel (sofern verfügbar) herunterzuladen"
    '
    'UseAsciiCheckBox
    '
    Me.UseAsciiCheckBox.AutoSize = True
    Me.PartDownloadContentPanel.SetColumnSpan(Me.UseAsciiCheckBox, 3)
    Me.UseAsciiCheckBox.Location = New System.Drawing.Point(3, 130)
    Me.UseAsciiCheckBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
    Me.UseAsciiCheckBox.Name = "UseAsciiCheckBox"
    Me.UseAsciiCheckBox.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.UseAsciiCheckBox.Size = New System.Drawing.Size(444, 17)
    Me.UseAsciiCheckBox.TabIndex = 8
    Me.UseAsciiCheckBox.Text = "Auffälligkeiten melden - Wenn etwas beim Verbindungsaufbau schiefläuft, sende in " & _
    "regelmäßigen Abständen Informationen über die Webseite"
    Me.UseAsciiCheckBox.UseVisualStyleBackColor = True
    '
    'AutoTranscodeComboBox
    '
    Me.AutoTranscodeComboBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AutoTranscodeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.AutoTranscodeComboBox.FormattingEnabled = True
    Me.AutoTranscodeComboBox.Items.AddRange(New Object() {"Nichts ausführen", "Vorher anfragen", "Ohne zu fragen"})
    Me.AutoTranscodeComboBox.Location = New System.Drawing.Point(204, 156)
    Me.AutoTranscodeComboBox.Name = "AutoTranscodeComboBox"
    Me.AutoTranscodeComboBox.Size = New System.Drawing.Size(314, 21)
    Me.AutoTranscodeComboBox.TabIndex = 43
    Me.AutoTranscodeComboBox.Visible = False
    '
    'AutoTranscodeLabel
    '
    Me.AutoTranscodeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.AutoTranscodeLabel.AutoSize = True
    Me.AutoTranscodeLabel.Location = New System.Drawing.Point(3, 160)
    Me.AutoTranscodeLabel.Name = "AutoTranscodeLabel"
    Me.AutoTranscodeLabel.Size = New System.Drawing.Size(186, 13)
    Me.AutoTranscodeLabel.TabIndex = 31
    Me.AutoTranscodeLabel.Text = "&Automatisch Konvertierung starten:"
    Me.AutoTranscodeLabel.Visible = False
    '
    'DisableTaskbarFlashingCheckBox
    '
    Me.DisableTaskbarFlashingCheckBox.AutoSize = True
    Me.PartDownloadContentPanel.SetColumnSpan(Me.DisableTaskbarFlashingCheckBox, 3)
    Me.DisableTaskbarFlashingCheckBox.Location = New System.Drawing.Point(3, 56)
    Me.DisableTaskbarFlashingCheckBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
    Me.DisableTaskbarFlashingCheckBox.Name = "DisableTaskbarFlashingCheckBox"
    Me.DisableTaskbarFlashingCheckBox.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.DisableTaskbarFlashingCheckBox.Size = New System.Drawing.Size(446, 17)
    Me.DisableTaskbarFlashingCheckBox.TabIndex = 4
    Me.DisableTaskbarFlashingCheckBox.Text = "Untertitel (falls verfügbar) in das Playlist-Dokument mit einbinden, sofern unters" & _
    "tützt"
    Me.DisableTaskbarFlashingCheckBox.UseVisualStyleBackColor = True
    '
    'ExpandablePanel3
    '
    Me.ExpandablePanel3.AutoSize = True
    Me.ExpandablePanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.ExpandablePanel3.ColumnCount = 1
    Me.ExpandablePanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.Controls.Add(Me.PartPlayerContentPanel, 0, 1)
    Me.ExpandablePanel3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpandablePanel3.Location = New System.Drawing.Point(8, 225)
    Me.ExpandablePanel3.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
    Me.ExpandablePanel3.Name = "ExpandablePanel3"
    Me.ExpandablePanel3.RowCount = 2
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel3.Size = New System.Drawing.Size(618, 140)
    Me.ExpandablePanel3.TabIndex = 3
    Me.ExpandablePanel3.TabStop = True
    Me.ExpandablePanel3.SetLabelText("Produktauswahl")
    '
    'PartPlayerContentPanel
    '
    Me.PartPlayerContentPanel.AutoSize = True
    Me.PartPlayerContentPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.PartPlayerContentPanel.ColumnCount = 1
    Me.PartPlayerContentPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.PartPlayerContentPanel.Controls.Add(Me.PlayersHintLabel, 0, 2)
    Me.PartPlayerContentPanel.Controls.Add(Me.PlayersIntroLabel, 0, 0)
    Me.PartPlayerContentPanel.Controls.Add(Me.PlayersPanel, 0, 1)
    Me.PartPlayerContentPanel.Controls.Add(Me.EnableAdblockCheckBox, 0, 3)
    Me.PartPlayerContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PartPlayerContentPanel.Location = New System.Drawing.Point(16, 36)
    Me.PartPlayerContentPanel.Margin = New System.Windows.Forms.Padding(16, 0, 0, 0)
    Me.PartPlayerContentPanel.Name = "PartPlayerContentPanel"
    Me.PartPlayerContentPanel.RowCount = 4
    Me.PartPlayerContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartPlayerContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartPlayerContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartPlayerContentPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PartPlayerContentPanel.Size = New System.Drawing.Size(602, 104)
    Me.PartPlayerContentPanel.TabIndex = 1
    '
    'PlayersHintLabel
    '
    Me.PlayersHintLabel.AutoSize = True
    Me.PlayersHintLabel.Location = New System.Drawing.Point(3, 68)
    Me.PlayersHintLabel.Name = "PlayersHintLabel"
    Me.PlayersHintLabel.Size = New System.Drawing.Size(466, 13)
    Me.PlayersHintLabel.TabIndex = 9
    Me.PlayersHintLabel.Text = "Lass mich bei einem Doppelklick die Sendung anschauen, indem die passende Explore" & _
    "r-Aktion aufgerufen wird."
    '
    'PlayersIntroLabel
    '
    Me.PlayersIntroLabel.AutoSize = True
    Me.PlayersIntroLabel.BackColor = System.Drawing.Color.White
    Me.PlayersIntroLabel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PlayersIntroLabel.Location = New System.Drawing.Point(3, 0)
    Me.PlayersIntroLabel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 5)
    Me.PlayersIntroLabel.Name = "PlayersIntroLabel"
    Me.PlayersIntroLabel.Size = New System.Drawing.Size(596, 26)
    Me.PlayersIntroLabel.TabIndex = 4
    Me.PlayersIntroLabel.Text = resources.GetString("chkChannelFolders.Text")
    '
    'PlayersPanel
    '
    Me.PlayersPanel.AutoSize = True
    Me.PlayersPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.PlayersPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PlayersPanel.Controls.Add(Me.PlayerList)
    Me.PlayersPanel.Controls.Add(Me.FooterLinks)
    Me.PlayersPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PlayersPanel.Location = New System.Drawing.Point(6, 34)
    Me.PlayersPanel.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
    Me.PlayersPanel.Name = "PlayersPanel"
    Me.PlayersPanel.Size = New System.Drawing.Size(593, 31)
    Me.PlayersPanel.TabIndex = 11
    '
    'PlayerList
    '
    Me.PlayerList.AutoSize = True
    Me.PlayerList.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.PlayerList.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PlayerList.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
    Me.PlayerList.Location = New System.Drawing.Point(0, 0)
    Me.PlayerList.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
    Me.PlayerList.Name = "PlayerList"
    Me.PlayerList.Size = New System.Drawing.Size(591, 0)
    Me.PlayerList.TabIndex = 7
    Me.PlayerList.WrapContents = False
    '
    'FooterLinks
    '
    Me.FooterLinks.AutoSize = True
    Me.FooterLinks.Controls.Add(Me.AddPlayerLink)
    Me.FooterLinks.Controls.Add(Me.RemovePlayerLink)
    Me.FooterLinks.Controls.Add(Me.SeparatorLabel1)
    Me.FooterLinks.Controls.Add(Me.PlayerUpLink)
    Me.FooterLinks.Controls.Add(Me.PlayerDownLink)
    Me.FooterLinks.Controls.Add(Me.SeparatorLabel2)
    Me.FooterLinks.Controls.Add(Me.SetDefaultLink)
    Me.FooterLinks.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.FooterLinks.Location = New System.Drawing.Point(0, 0)
    Me.FooterLinks.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
    Me.FooterLinks.Name = "FooterLinks"
    Me.FooterLinks.Padding = New System.Windows.Forms.Padding(0, 7, 0, 6)
    Me.FooterLinks.Size = New System.Drawing.Size(591, 29)
    Me.FooterLinks.TabIndex = 10
    '
    'AddPlayerLink
    '
    Me.AddPlayerLink.ActiveLinkColor = System.Drawing.Color.Blue
    Me.AddPlayerLink.AutoSize = True
    Me.AddPlayerLink.BackColor = System.Drawing.Color.Transparent
    Me.AddPlayerLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.AddPlayerLink.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.AddPlayerLink.Location = New System.Drawing.Point(3, 7)
    Me.AddPlayerLink.Name = "AddPlayerLink"
    Me.AddPlayerLink.Padding = New System.Windows.Forms.Padding(0, 1, 0, 2)
    Me.AddPlayerLink.Size = New System.Drawing.Size(90, 16)
    Me.AddPlayerLink.TabIndex = 1
    Me.AddPlayerLink.TabStop = True
    Me.AddPlayerLink.Text = "Hinzufügen" & Global.Microsoft.VisualBasic.ChrW(8230)
    '
    'RemovePlayerLink
    '
    Me.RemovePlayerLink.ActiveLinkColor = System.Drawing.Color.Blue
    Me.RemovePlayerLink.AutoSize = True
    Me.RemovePlayerLink.BackColor = System.Drawing.Color.Transparent
    Me.RemovePlayerLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.RemovePlayerLink.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.RemovePlayerLink.Location = New System.Drawing.Point(99, 7)
    Me.RemovePlayerLink.Name = "RemovePlayerLink"
    Me.RemovePlayerLink.Padding = New System.Windows.Forms.Padding(0, 1, 0, 2)
    Me.RemovePlayerLink.Size = New System.Drawing.Size(100, 16)
    Me.RemovePlayerLink.TabIndex = 2
    Me.RemovePlayerLink.TabStop = True
    Me.RemovePlayerLink.Text = "Entfernen"
    '
    'SeparatorLabel1
    '
    Me.SeparatorLabel1.AutoSize = True
    Me.SeparatorLabel1.BackColor = System.Drawing.Color.Transparent
    Me.SeparatorLabel1.Location = New System.Drawing.Point(205, 7)
    Me.SeparatorLabel1.Name = "SeparatorLabel1"
    Me.SeparatorLabel1.Size = New System.Drawing.Size(9, 13)
    Me.SeparatorLabel1.TabIndex = 4
    Me.SeparatorLabel1.Text = "|"
    '
    'PlayerUpLink
    '
    Me.PlayerUpLink.ActiveLinkColor = System.Drawing.Color.Blue
    Me.PlayerUpLink.AutoSize = True
    Me.PlayerUpLink.BackColor = System.Drawing.Color.Transparent
    Me.PlayerUpLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.PlayerUpLink.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.PlayerUpLink.Location = New System.Drawing.Point(220, 7)
    Me.PlayerUpLink.Name = "PlayerUpLink"
    Me.PlayerUpLink.Padding = New System.Windows.Forms.Padding(0, 1, 0, 2)
    Me.PlayerUpLink.Size = New System.Drawing.Size(40, 16)
    Me.PlayerUpLink.TabIndex = 3
    Me.PlayerUpLink.TabStop = True
    Me.PlayerUpLink.Text = "Hoch"
    '
    'PlayerDownLink
    '
    Me.PlayerDownLink.ActiveLinkColor = System.Drawing.Color.Blue
    Me.PlayerDownLink.AutoSize = True
    Me.PlayerDownLink.BackColor = System.Drawing.Color.Transparent
    Me.PlayerDownLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.PlayerDownLink.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.PlayerDownLink.Location = New System.Drawing.Point(266, 7)
    Me.PlayerDownLink.Name = "PlayerDownLink"
    Me.PlayerDownLink.Padding = New System.Windows.Forms.Padding(0, 1, 0, 2)
    Me.PlayerDownLink.Size = New System.Drawing.Size(59, 16)
    Me.PlayerDownLink.TabIndex = 3
    Me.PlayerDownLink.TabStop = True
    Me.PlayerDownLink.Text = "Runter"
    '
    'SeparatorLabel2
    '
    Me.SeparatorLabel2.AutoSize = True
    Me.SeparatorLabel2.BackColor = System.Drawing.Color.Transparent
    Me.SeparatorLabel2.Location = New System.Drawing.Point(331, 7)
    Me.SeparatorLabel2.Name = "SeparatorLabel2"
    Me.SeparatorLabel2.Size = New System.Drawing.Size(9, 13)
    Me.SeparatorLabel2.TabIndex = 4
    Me.SeparatorLabel2.Text = "|"
    '
    'SetDefaultLink
    '
    Me.SetDefaultLink.ActiveLinkColor = System.Drawing.Color.Blue
    Me.SetDefaultLink.AutoSize = True
    Me.SetDefaultLink.BackColor = System.Drawing.Color.Transparent
    Me.SetDefaultLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.SetDefaultLink.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.SetDefaultLink.Location = New System.Drawing.Point(346, 7)
    Me.SetDefaultLink.Name = "SetDefaultLink"
    Me.SetDefaultLink.Padding = New System.Windows.Forms.Padding(0, 1, 0, 2)
    Me.SetDefaultLink.Size = New System.Drawing.Size(160, 16)
    Me.SetDefaultLink.TabIndex = 3
    Me.SetDefaultLink.TabStop = True
    Me.SetDefaultLink.Text = "Als Standard festlegen"
    '
    'EnableAdblockCheckBox
    '
    Me.EnableAdblockCheckBox.AutoSize = True
    Me.EnableAdblockCheckBox.Location = New System.Drawing.Point(3, 84)
    Me.EnableAdblockCheckBox.Name = "EnableAdblockCheckBox"
    Me.EnableAdblockCheckBox.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.EnableAdblockCheckBox.Size = New System.Drawing.Size(393, 17)
    Me.EnableAdblockCheckBox.TabIndex = 12
    Me.EnableAdblockCheckBox.Text = "Taskleiste nicht zum Blinken bringen (Notification Area hat immer noch Effekt)"
    Me.EnableAdblockCheckBox.UseVisualStyleBackColor = True
    '
    'ExpandablePanel4
    '
    Me.ExpandablePanel4.AutoSize = True
    Me.ExpandablePanel4.ColumnCount = 1
    Me.ExpandablePanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ExpandablePanel4.Controls.Add(Me.DoubleClickToWatchCheckBox, 0, 1)
    Me.ExpandablePanel4.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpandablePanel4.Location = New System.Drawing.Point(8, 9)
    Me.ExpandablePanel4.Margin = New System.Windows.Forms.Padding(0)
    Me.ExpandablePanel4.Name = "ExpandablePanel4"
    Me.ExpandablePanel4.RowCount = 2
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ExpandablePanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.ExpandablePanel4.Size = New System.Drawing.Size(618, 53)
    Me.ExpandablePanel4.TabIndex = 1
    Me.ExpandablePanel4.TabStop = True
    Me.ExpandablePanel4.SetLabelText("Allgemein")
    '
    'DoubleClickToWatchCheckBox
    '
    Me.DoubleClickToWatchCheckBox.AutoSize = True
    Me.DoubleClickToWatchCheckBox.Location = New System.Drawing.Point(16, 36)
    Me.DoubleClickToWatchCheckBox.Margin = New System.Windows.Forms.Padding(16, 0, 3, 0)
    Me.DoubleClickToWatchCheckBox.Name = "DoubleClickToWatchCheckBox"
    Me.DoubleClickToWatchCheckBox.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.DoubleClickToWatchCheckBox.Size = New System.Drawing.Size(346, 17)
    Me.DoubleClickToWatchCheckBox.TabIndex = 62
    Me.DoubleClickToWatchCheckBox.Text = "Alle Statusmeldungen in der System Tray Area unterdrücken"
    Me.DoubleClickToWatchCheckBox.UseVisualStyleBackColor = True
    '
    'FooterTablePanel
    '
    Me.FooterTablePanel.AutoSize = True
    Me.FooterTablePanel.BackColor = System.Drawing.SystemColors.Control
    Me.FooterTablePanel.ColumnCount = 3
    Me.FooterTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FooterTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FooterTablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FooterTablePanel.Controls.Add(Me.OkButton, 1, 0)
    Me.FooterTablePanel.Controls.Add(Me.CancelButton, 2, 0)
    Me.FooterTablePanel.Controls.Add(Me.HiddenButton, 0, 0)
    Me.FooterTablePanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.FooterTablePanel.Location = New System.Drawing.Point(0, 816)
    Me.FooterTablePanel.Name = "FooterTablePanel"
    Me.FooterTablePanel.Padding = New System.Windows.Forms.Padding(13, 10, 10, 10)
    Me.FooterTablePanel.RowCount = 1
    Me.FooterTablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FooterTablePanel.Size = New System.Drawing.Size(634, 52)
    Me.FooterTablePanel.TabIndex = 55
    '
    'HiddenButton
    '
    Me.HiddenButton.Location = New System.Drawing.Point(16, 13)
    Me.HiddenButton.Name = "HiddenButton"
    Me.HiddenButton.Size = New System.Drawing.Size(75, 23)
    Me.HiddenButton.TabIndex = 49
    Me.HiddenButton.Text = "HiddenButton"
    Me.HiddenButton.UseVisualStyleBackColor = True
    Me.HiddenButton.Visible = False
    '
    'Options
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.AutoSize = True
    Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.BackColor = System.Drawing.Color.White
    MyBase.CancelButton = Me.CancelButton
    Me.ClientSize = New System.Drawing.Size(634, 868)
    Me.Controls.Add(Me.OverallTablePanel)
    Me.Controls.Add(Me.FooterTablePanel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MaximumSize = New System.Drawing.Size(650, 1000)
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(650, 39)
    Me.Name = "Options"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Options"
    Me.OverallTablePanel.ResumeLayout(False)
    Me.OverallTablePanel.PerformLayout()
    Me.ExpandablePanel5.ResumeLayout(False)
    Me.ExpandablePanel5.PerformLayout()
    Me.ProxyFieldsPanel.ResumeLayout(False)
    Me.ProxyFieldsPanel.PerformLayout()
    Me.ProxyInfoPanel.ResumeLayout(False)
    Me.ProxyInfoPanel.PerformLayout()
    CType(Me.ProxyPortNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ProxyTestPanel.ResumeLayout(False)
    Me.ProxyTestPanel.PerformLayout()
    Me.ExpandablePanel1.ResumeLayout(False)
    Me.ExpandablePanel1.PerformLayout()
    Me.PartSkuContentPanel.ResumeLayout(False)
    Me.PartSkuContentPanel.PerformLayout()
    Me.SkuWarningPanel.ResumeLayout(False)
    Me.SkuWarningPanel.PerformLayout()
    CType(Me.WarningIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ExpandablePanel2.ResumeLayout(False)
    Me.ExpandablePanel2.PerformLayout()
    Me.PartDownloadContentPanel.ResumeLayout(False)
    Me.PartDownloadContentPanel.PerformLayout()
    Me.ExpandablePanel3.ResumeLayout(False)
    Me.ExpandablePanel3.PerformLayout()
    Me.PartPlayerContentPanel.ResumeLayout(False)
    Me.PartPlayerContentPanel.PerformLayout()
    Me.PlayersPanel.ResumeLayout(False)
    Me.PlayersPanel.PerformLayout()
    Me.FooterLinks.ResumeLayout(False)
    Me.FooterLinks.PerformLayout()
    Me.ExpandablePanel4.ResumeLayout(False)
    Me.ExpandablePanel4.PerformLayout()
    Me.FooterTablePanel.ResumeLayout(False)
    Me.FooterTablePanel.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents PartPlayerContentPanel As TableLayoutPanel
  Friend WithEvents PlayersIntroLabel As Label
  Friend WithEvents PartDownloadContentPanel As TableLayoutPanel
  Friend WithEvents FilenameLabel As Label
  Friend WithEvents OkButton As Button
  Friend Shadows WithEvents CancelButton As Button
  Friend WithEvents DownloadDirBrowser As FolderBrowserDialog
  Friend WithEvents BrowseDownloadDirButton As Button
  Friend WithEvents OverallTablePanel As TableLayoutPanel
  Friend WithEvents FooterTablePanel As TableLayoutPanel
  Friend WithEvents HiddenButton As Button
  Friend WithEvents PlayerList As PlayerButtonPanel
  Friend WithEvents ChannelFoldersCheckBox As CheckBox
  Friend WithEvents CustomFilenameFormatTextBox As TextBox
  Friend WithEvents PathSeparatorHelpButton As Button
  Friend WithEvents DownloadDirTextBox As TextBox
  Friend WithEvents DownloadDirLabel As Label
  Friend WithEvents CustomFilenameCheckBox As CheckBox
  Friend WithEvents PlayersHintLabel As Label
  Friend WithEvents FilenameHintLabel As Label
  Friend WithEvents FooterLinks As PaddedTexturedFlowPanel
  Friend WithEvents PlayersPanel As Panel
  Friend WithEvents UseAsciiCheckBox As CheckBox
  Friend WithEvents EnableAdblockCheckBox As CheckBox
  Friend WithEvents AddPlayerLink As ActionLinkLabel
  Friend WithEvents RemovePlayerLink As ActionLinkLabel
  Friend WithEvents SetDefaultLink As ActionLinkLabel
  Friend WithEvents AutoTranscodeComboBox As ComboBox
  Friend WithEvents AutoTranscodeLabel As Label
  Friend WithEvents ExpandablePanel1 As CollapsibleGroupPanel
  Friend WithEvents PartSkuContentPanel As TableLayoutPanel
  Friend WithEvents SectionLabel1 As Label
  Friend WithEvents ClosedCaptionsCheckBox As CheckBox
  Friend WithEvents SkuWarningPanel As TableLayoutPanel
  Friend WithEvents SkuWarningLabel As Label
  Friend WithEvents WarningIconPictureBox As PictureBox
  Friend WithEvents SkuSelectComboBox As ComboBox
  Friend WithEvents ExpandablePanel2 As CollapsibleGroupPanel
  Friend WithEvents ExpandablePanel3 As CollapsibleGroupPanel
  Friend WithEvents ExpandablePanel4 As CollapsibleGroupPanel
  Friend WithEvents DoubleClickToWatchCheckBox As CheckBox
  Friend WithEvents ExpandablePanel5 As CollapsibleGroupPanel
  Friend WithEvents ProxyInfoPanel As TableLayoutPanel
  Friend WithEvents ProxyUsernameTextBox As TextBox
  Friend WithEvents ProxyAddressTextBox As TextBox
  Friend WithEvents ProxyHostLabel As Label
  Friend WithEvents ProxyUsernameLabel As Label
  Friend WithEvents ProxyFieldsPanel As TableLayoutPanel
  Friend WithEvents ProxyPortNumericUpDown As NumericUpDown
  Friend WithEvents ProxyTypeComboBox As ComboBox
  Friend WithEvents ProxyTypeLabel As Label
  Friend WithEvents TestProxyButton As Button
  Friend WithEvents ProxyTestPanel As TableLayoutPanel
  Friend WithEvents ProxyTestUrlTextBox As TextBox
  Friend WithEvents ProxyTestUrlLabel As Label
  Friend WithEvents SeparatorLabel1 As Label
  Friend WithEvents PlayerUpLink As ActionLinkLabel
  Friend WithEvents PlayerDownLink As ActionLinkLabel
  Friend WithEvents SeparatorLabel2 As Label
  Friend WithEvents ProxyPortLabel As Label
  Friend WithEvents ProxyPasswordLabel As Label
  Friend WithEvents ProxyPasswordTextBox As TextBox
  Friend WithEvents DisableTaskbarFlashingCheckBox As CheckBox
  Friend WithEvents ProxyHeaderLabel As Label
End Class
