<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecordingScheduleForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecordingScheduleForm))
        Me.RdbNow = New System.Windows.Forms.RadioButton()
        Me.RdbScheduled = New System.Windows.Forms.RadioButton()
        Me.TlpFooter = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.TlpWarning = New System.Windows.Forms.TableLayoutPanel()
        Me.LblSkuWarning = New System.Windows.Forms.Label()
        Me.WarningIcon = New System.Windows.Forms.PictureBox()
        Me.LblEndCaption = New System.Windows.Forms.Label()
        Me.LblComputedDuration = New System.Windows.Forms.Label()
        Me.TlpLocalTZWarning = New System.Windows.Forms.TableLayoutPanel()
        Me.LblLocalTZWarning = New System.Windows.Forms.Label()
        Me.LocalTZIcon = New System.Windows.Forms.PictureBox()
        Me.TlpPaddingOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.ChkPrePadding = New System.Windows.Forms.CheckBox()
        Me.NudPrePadding = New System.Windows.Forms.NumericUpDown()
        Me.ChkPostPadding = New System.Windows.Forms.CheckBox()
        Me.NudPostPadding = New System.Windows.Forms.NumericUpDown()
        Me.TlpWakeTimer = New System.Windows.Forms.TableLayoutPanel()
        Me.LblWakeHelp = New System.Windows.Forms.Label()
        Me.WakeIcon = New System.Windows.Forms.PictureBox()
        Me.TimRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.DtpBegin = New DateTimePickerEx()
        Me.DtpEnd = New DateTimePickerEx()
        Me.TlpFooter.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.TlpWarning.SuspendLayout()
        CType(Me.WarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TlpLocalTZWarning.SuspendLayout()
        CType(Me.LocalTZIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TlpPaddingOptions.SuspendLayout()
        CType(Me.NudPrePadding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudPostPadding, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TlpWakeTimer.SuspendLayout()
        CType(Me.WakeIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RdbNow
        '
        Me.RdbNow.AutoSize = True
        Me.RdbNow.Checked = True
        Me.RdbNow.Location = New System.Drawing.Point(43, 23)
        Me.RdbNow.Name = StringTable.aug(-352500198)
        Me.RdbNow.Size = New System.Drawing.Size(148, 17)
        Me.RdbNow.TabIndex = 3
        Me.RdbNow.TabStop = True
        Me.RdbNow.Text = StringTable.aug(-352500217)
        Me.RdbNow.UseVisualStyleBackColor = True
        '
        'RdbScheduled
        '
        Me.RdbScheduled.AutoSize = True
        Me.RdbScheduled.Location = New System.Drawing.Point(43, 46)
        Me.RdbScheduled.Name = StringTable.aug(-352500121)
        Me.RdbScheduled.Size = New System.Drawing.Size(125, 17)
        Me.RdbScheduled.TabIndex = 4
        Me.RdbScheduled.Text = StringTable.aug(-352500134)
        Me.RdbScheduled.UseVisualStyleBackColor = True
        '
        'TlpFooter
        '
        Me.TlpFooter.AutoSize = True
        Me.TlpFooter.BackColor = System.Drawing.SystemColors.Control
        Me.TlpFooter.ColumnCount = 3
        Me.TlpFooter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpFooter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TlpFooter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TlpFooter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TlpFooter.Controls.Add(Me.BtnOK, 1, 0)
        Me.TlpFooter.Controls.Add(Me.BtnCancel, 2, 0)
        Me.TlpFooter.Controls.Add(Me.TlpWarning, 0, 0)
        Me.TlpFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TlpFooter.Location = New System.Drawing.Point(0, 471)
        Me.TlpFooter.Name = StringTable.aug(-352493365)
        Me.TlpFooter.Padding = New System.Windows.Forms.Padding(6, 10, 10, 10)
        Me.TlpFooter.RowCount = 1
        Me.TlpFooter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpFooter.Size = New System.Drawing.Size(368, 52)
        Me.TlpFooter.TabIndex = 56
        '
        'BtnOK
        '
        Me.BtnOK.AutoSize = True
        Me.BtnOK.Location = New System.Drawing.Point(189, 13)
        Me.BtnOK.Name = StringTable.aug(-352565797)
        Me.BtnOK.Size = New System.Drawing.Size(80, 26)
        Me.BtnOK.TabIndex = 47
        Me.BtnOK.Text = StringTable.aug(-352565817)
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.AutoSize = True
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(275, 13)
        Me.BtnCancel.Name = StringTable.aug(-352490141)
        Me.BtnCancel.Size = New System.Drawing.Size(80, 26)
        Me.BtnCancel.TabIndex = 48
        Me.BtnCancel.Text = StringTable.aug(-352571299)
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'MainLayout
        '
        Me.MainLayout.AutoSize = True
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.MainLayout.Controls.Add(Me.DtpBegin, 0, 2)
        Me.MainLayout.Controls.Add(Me.RdbNow, 0, 0)
        Me.MainLayout.Controls.Add(Me.RdbScheduled, 0, 1)
        Me.MainLayout.Controls.Add(Me.LblEndCaption, 0, 5)
        Me.MainLayout.Controls.Add(Me.LblComputedDuration, 0, 10)
        Me.MainLayout.Controls.Add(Me.TlpLocalTZWarning, 0, 3)
        Me.MainLayout.Controls.Add(Me.TlpPaddingOptions, 0, 8)
        Me.MainLayout.Controls.Add(Me.DtpEnd, 0, 6)
        Me.MainLayout.Controls.Add(Me.TlpWakeTimer, 0, 12)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Name = StringTable.aug(-352573061)
        Me.MainLayout.Padding = New System.Windows.Forms.Padding(40, 20, 40, 20)
        Me.MainLayout.RowCount = 13
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayout.Size = New System.Drawing.Size(368, 471)
        Me.MainLayout.TabIndex = 57
        '
        'TlpWarning
        '
        Me.TlpWarning.AutoSize = True
        Me.TlpWarning.ColumnCount = 2
        Me.TlpWarning.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TlpWarning.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TlpWarning.Controls.Add(Me.LblSkuWarning, 1, 0)
        Me.TlpWarning.Controls.Add(Me.WarningIcon, 0, 0)
        Me.TlpWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpWarning.Location = New System.Drawing.Point(6, 13)
        Me.TlpWarning.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.TlpWarning.MaximumSize = New System.Drawing.Size(260, 0)
        Me.TlpWarning.Name = StringTable.aug(-352500044)
        Me.TlpWarning.RowCount = 1
        Me.TlpWarning.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TlpWarning.Size = New System.Drawing.Size(180, 26)
        Me.TlpWarning.TabIndex = 61
        Me.TlpWarning.Visible = False
        '
        'LblSkuWarning
        '
        Me.LblSkuWarning.AutoSize = True
        Me.LblSkuWarning.Location = New System.Drawing.Point(16, 0)
        Me.LblSkuWarning.Margin = New System.Windows.Forms.Padding(0)
        Me.LblSkuWarning.Name = StringTable.aug(-352491341)
        Me.LblSkuWarning.Size = New System.Drawing.Size(164, 26)
        Me.LblSkuWarning.TabIndex = 59
        Me.LblSkuWarning.Text = StringTable.aug(-352500059)
        '
        'WarningIcon
        '
        Me.WarningIcon.Image = CType(ImageResources.eeu(), System.Drawing.Image)
        Me.WarningIcon.Location = New System.Drawing.Point(0, 0)
        Me.WarningIcon.Margin = New System.Windows.Forms.Padding(0)
        Me.WarningIcon.Name = StringTable.aug(-352488822)
        Me.WarningIcon.Size = New System.Drawing.Size(16, 16)
        Me.WarningIcon.TabIndex = 0
        Me.WarningIcon.TabStop = False
        '
        'LblEndCaption
        '
        Me.LblEndCaption.AutoSize = True
        Me.LblEndCaption.Location = New System.Drawing.Point(59, 160)
        Me.LblEndCaption.Margin = New System.Windows.Forms.Padding(19, 3, 3, 4)
        Me.LblEndCaption.Name = StringTable.aug(-352565921)
        Me.LblEndCaption.Size = New System.Drawing.Size(44, 13)
        Me.LblEndCaption.TabIndex = 62
        Me.LblEndCaption.Text = StringTable.aug(-352501452)
        '
        'LblComputedDuration
        '
        Me.LblComputedDuration.AutoSize = True
        Me.LblComputedDuration.Location = New System.Drawing.Point(59, 298)
        Me.LblComputedDuration.Margin = New System.Windows.Forms.Padding(19, 3, 3, 4)
        Me.LblComputedDuration.Name = StringTable.aug(-352501463)
        Me.LblComputedDuration.Size = New System.Drawing.Size(42, 13)
        Me.LblComputedDuration.TabIndex = 6
        Me.LblComputedDuration.Text = StringTable.aug(-352501504)
        '
        'TlpLocalTZWarning
        '
        Me.TlpLocalTZWarning.AutoSize = True
        Me.TlpLocalTZWarning.ColumnCount = 2
        Me.TlpLocalTZWarning.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TlpLocalTZWarning.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TlpLocalTZWarning.Controls.Add(Me.LblLocalTZWarning, 1, 0)
        Me.TlpLocalTZWarning.Controls.Add(Me.LocalTZIcon, 0, 0)
        Me.TlpLocalTZWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpLocalTZWarning.Location = New System.Drawing.Point(43, 95)
        Me.TlpLocalTZWarning.MaximumSize = New System.Drawing.Size(260, 0)
        Me.TlpLocalTZWarning.Name = StringTable.aug(-352501390)
        Me.TlpLocalTZWarning.RowCount = 1
        Me.TlpLocalTZWarning.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TlpLocalTZWarning.Size = New System.Drawing.Size(260, 39)
        Me.TlpLocalTZWarning.TabIndex = 64
        Me.TlpLocalTZWarning.Visible = False
        '
        'LblLocalTZWarning
        '
        Me.LblLocalTZWarning.AutoSize = True
        Me.LblLocalTZWarning.Location = New System.Drawing.Point(16, 0)
        Me.LblLocalTZWarning.Margin = New System.Windows.Forms.Padding(0)
        Me.LblLocalTZWarning.Name = StringTable.aug(-352501398)
        Me.LblLocalTZWarning.Size = New System.Drawing.Size(239, 39)
        Me.LblLocalTZWarning.TabIndex = 59
        Me.LblLocalTZWarning.Text = StringTable.aug(-352501438)
        '
        'LocalTZIcon
        '
        Me.LocalTZIcon.Image = CType(ImageResources.eeu(), System.Drawing.Image)
        Me.LocalTZIcon.Location = New System.Drawing.Point(0, 0)
        Me.LocalTZIcon.Margin = New System.Windows.Forms.Padding(0)
        Me.LocalTZIcon.Name = StringTable.aug(-352501691)
        Me.LocalTZIcon.Size = New System.Drawing.Size(16, 16)
        Me.LocalTZIcon.TabIndex = 0
        Me.LocalTZIcon.TabStop = False
        '
        'TlpPaddingOptions
        '
        Me.TlpPaddingOptions.AutoSize = True
        Me.TlpPaddingOptions.ColumnCount = 2
        Me.TlpPaddingOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpPaddingOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TlpPaddingOptions.Controls.Add(Me.ChkPrePadding, 0, 0)
        Me.TlpPaddingOptions.Controls.Add(Me.NudPrePadding, 1, 0)
        Me.TlpPaddingOptions.Controls.Add(Me.ChkPostPadding, 0, 1)
        Me.TlpPaddingOptions.Controls.Add(Me.NudPostPadding, 1, 1)
        Me.TlpPaddingOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpPaddingOptions.Location = New System.Drawing.Point(40, 223)
        Me.TlpPaddingOptions.Margin = New System.Windows.Forms.Padding(0)
        Me.TlpPaddingOptions.Name = StringTable.aug(-352573437)
        Me.TlpPaddingOptions.RowCount = 2
        Me.TlpPaddingOptions.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TlpPaddingOptions.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TlpPaddingOptions.Size = New System.Drawing.Size(288, 52)
        Me.TlpPaddingOptions.TabIndex = 65
        '
        'ChkPrePadding
        '
        Me.ChkPrePadding.AutoSize = True
        Me.ChkPrePadding.Location = New System.Drawing.Point(3, 3)
        Me.ChkPrePadding.Name = StringTable.aug(-352501573)
        Me.ChkPrePadding.Size = New System.Drawing.Size(167, 17)
        Me.ChkPrePadding.TabIndex = 0
        Me.ChkPrePadding.Text = StringTable.aug(-352501615)
        Me.ChkPrePadding.UseVisualStyleBackColor = True
        '
        'NudPrePadding
        '
        Me.NudPrePadding.AutoSize = True
        Me.NudPrePadding.Location = New System.Drawing.Point(250, 3)
        Me.NudPrePadding.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.NudPrePadding.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudPrePadding.Name = StringTable.aug(-352501515)
        Me.NudPrePadding.Size = New System.Drawing.Size(35, 20)
        Me.NudPrePadding.TabIndex = 1
        Me.NudPrePadding.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'ChkPostPadding
        '
        Me.ChkPostPadding.AutoSize = True
        Me.ChkPostPadding.Location = New System.Drawing.Point(3, 29)
        Me.ChkPostPadding.Name = StringTable.aug(-352501549)
        Me.ChkPostPadding.Size = New System.Drawing.Size(151, 17)
        Me.ChkPostPadding.TabIndex = 0
        Me.ChkPostPadding.Text = StringTable.aug(-352501554)
        Me.ChkPostPadding.UseVisualStyleBackColor = True
        '
        'NudPostPadding
        '
        Me.NudPostPadding.AutoSize = True
        Me.NudPostPadding.Location = New System.Drawing.Point(250, 29)
        Me.NudPostPadding.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.NudPostPadding.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudPostPadding.Name = StringTable.aug(-352500948)
        Me.NudPostPadding.Size = New System.Drawing.Size(35, 20)
        Me.NudPostPadding.TabIndex = 1
        Me.NudPostPadding.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TlpWakeTimer
        '
        Me.TlpWakeTimer.AutoSize = True
        Me.TlpWakeTimer.ColumnCount = 2
        Me.TlpWakeTimer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TlpWakeTimer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TlpWakeTimer.Controls.Add(Me.LblWakeHelp, 1, 0)
        Me.TlpWakeTimer.Controls.Add(Me.WakeIcon, 0, 0)
        Me.TlpWakeTimer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpWakeTimer.Location = New System.Drawing.Point(43, 338)
        Me.TlpWakeTimer.MaximumSize = New System.Drawing.Size(260, 0)
        Me.TlpWakeTimer.Name = StringTable.aug(-352500981)
        Me.TlpWakeTimer.RowCount = 1
        Me.TlpWakeTimer.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TlpWakeTimer.Size = New System.Drawing.Size(260, 117)
        Me.TlpWakeTimer.TabIndex = 61
        Me.TlpWakeTimer.Visible = False
        '
        'LblWakeHelp
        '
        Me.LblWakeHelp.AutoSize = True
        Me.LblWakeHelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblWakeHelp.Location = New System.Drawing.Point(16, 0)
        Me.LblWakeHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.LblWakeHelp.Name = StringTable.aug(-352564444)
        Me.LblWakeHelp.Size = New System.Drawing.Size(244, 117)
        Me.LblWakeHelp.TabIndex = 59
        Me.LblWakeHelp.Text = resources.GetString(StringTable.aug(-352567139))
        '
        'WakeIcon
        '
        Me.WakeIcon.Image = CType(ImageResources.eeu(), System.Drawing.Image)
        Me.WakeIcon.Location = New System.Drawing.Point(0, 0)
        Me.WakeIcon.Margin = New System.Windows.Forms.Padding(0)
        Me.WakeIcon.Name = StringTable.aug(-352500866)
        Me.WakeIcon.Size = New System.Drawing.Size(16, 16)
        Me.WakeIcon.TabIndex = 0
        Me.WakeIcon.TabStop = False
        '
        'TimRefresh
        '
        Me.TimRefresh.Enabled = True
        '
        'DtpBegin
        '
        Me.DtpBegin.CustomFormat = StringTable.aug(-352500884)
        Me.DtpBegin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DtpBegin.Enabled = False
        Me.DtpBegin.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpBegin.adh(False)
        Me.DtpBegin.Location = New System.Drawing.Point(62, 69)
        Me.DtpBegin.Margin = New System.Windows.Forms.Padding(22, 3, 3, 3)
        Me.DtpBegin.Name = StringTable.aug(-352500921)
        Me.DtpBegin.ShowUpDown = True
        Me.DtpBegin.Size = New System.Drawing.Size(263, 20)
        Me.DtpBegin.TabIndex = 66
        '
        'DtpEnd
        '
        Me.DtpEnd.CustomFormat = StringTable.aug(-352500884)
        Me.DtpEnd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpEnd.adh(False)
        Me.DtpEnd.Location = New System.Drawing.Point(62, 180)
        Me.DtpEnd.Margin = New System.Windows.Forms.Padding(22, 3, 3, 3)
        Me.DtpEnd.Name = StringTable.aug(-352500810)
        Me.DtpEnd.ShowUpDown = True
        Me.DtpEnd.Size = New System.Drawing.Size(263, 20)
        Me.DtpEnd.TabIndex = 67
        '
        'RecordingScheduleForm
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(368, 523)
        Me.Controls.Add(Me.MainLayout)
        Me.Controls.Add(Me.TlpFooter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(326, 200)
        Me.Name = StringTable.aug(-352500829)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.aug(-352500840)
        Me.TlpFooter.ResumeLayout(False)
        Me.TlpFooter.PerformLayout()
        Me.MainLayout.ResumeLayout(False)
        Me.MainLayout.PerformLayout()
        Me.TlpWarning.ResumeLayout(False)
        Me.TlpWarning.PerformLayout()
        CType(Me.WarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TlpLocalTZWarning.ResumeLayout(False)
        Me.TlpLocalTZWarning.PerformLayout()
        CType(Me.LocalTZIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TlpPaddingOptions.ResumeLayout(False)
        Me.TlpPaddingOptions.PerformLayout()
        CType(Me.NudPrePadding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudPostPadding, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TlpWakeTimer.ResumeLayout(False)
        Me.TlpWakeTimer.PerformLayout()
        CType(Me.WakeIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RdbNow As System.Windows.Forms.RadioButton
    Friend WithEvents RdbScheduled As System.Windows.Forms.RadioButton
    Friend WithEvents TlpFooter As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TlpWarning As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblSkuWarning As System.Windows.Forms.Label
    Friend WithEvents WarningIcon As System.Windows.Forms.PictureBox
    Friend WithEvents LblEndCaption As System.Windows.Forms.Label
    Friend WithEvents LblComputedDuration As System.Windows.Forms.Label
    Friend WithEvents TimRefresh As System.Windows.Forms.Timer
    Friend WithEvents TlpLocalTZWarning As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblLocalTZWarning As System.Windows.Forms.Label
    Friend WithEvents LocalTZIcon As System.Windows.Forms.PictureBox
    Friend WithEvents TlpPaddingOptions As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ChkPrePadding As System.Windows.Forms.CheckBox
    Friend WithEvents NudPrePadding As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChkPostPadding As System.Windows.Forms.CheckBox
    Friend WithEvents NudPostPadding As System.Windows.Forms.NumericUpDown
    Friend WithEvents TlpWakeTimer As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblWakeHelp As System.Windows.Forms.Label
    Friend WithEvents WakeIcon As System.Windows.Forms.PictureBox
    Friend WithEvents DtpBegin As DateTimePickerEx
    Friend WithEvents DtpEnd As DateTimePickerEx
End Class
