<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class CustomUrlConfigurator
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.QualityCombo = New System.Windows.Forms.ComboBox()
        Me.RtmpdumpLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.InstructionLabel = New System.Windows.Forms.Label()
        Me.YOptionCheck = New System.Windows.Forms.CheckBox()
        Me.AOptionCheck = New System.Windows.Forms.CheckBox()
        Me.NOptionCheck = New System.Windows.Forms.CheckBox()
        Me.LOptionCheck = New System.Windows.Forms.CheckBox()
        Me.WOptionCheck = New System.Windows.Forms.CheckBox()
        Me.NOptionText = New System.Windows.Forms.TextBox()
        Me.AOptionText = New System.Windows.Forms.TextBox()
        Me.YOptionText = New System.Windows.Forms.TextBox()
        Me.WOptionText = New System.Windows.Forms.TextBox()
        Me.VOptionCheck = New System.Windows.Forms.CheckBox()
        Me.COptionCheck = New System.Windows.Forms.CheckBox()
        Me.OutputNameText = New System.Windows.Forms.TextBox()
        Me.OutputLabel = New System.Windows.Forms.Label()
        Me.ExtensionLabel = New System.Windows.Forms.Label()
        Me.COptionText = New System.Windows.Forms.TextBox()
        Me.TestButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.RtmpdumpLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'QualityCombo
        '
        Me.QualityCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QualityCombo.Enabled = False
        Me.QualityCombo.FormattingEnabled = True
        Me.QualityCombo.Items.AddRange(New Object() {"RTMP", "RTMPE", "RTMPS", "RTMPT", "RTMPTE", "RTMFP"})
        Me.QualityCombo.Location = New System.Drawing.Point(148, 21)
        Me.QualityCombo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.QualityCombo.Name = "cboL"
        Me.QualityCombo.Size = New System.Drawing.Size(244, 21)
        Me.QualityCombo.TabIndex = 0
        '
        'RtmpdumpLayout
        '
        Me.RtmpdumpLayout.ColumnCount = 5
        Me.RtmpdumpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RtmpdumpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RtmpdumpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RtmpdumpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RtmpdumpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RtmpdumpLayout.Controls.Add(Me.InstructionLabel, 0, 0)
        Me.RtmpdumpLayout.Controls.Add(Me.YOptionCheck, 0, 4)
        Me.RtmpdumpLayout.Controls.Add(Me.AOptionCheck, 0, 3)
        Me.RtmpdumpLayout.Controls.Add(Me.NOptionCheck, 0, 2)
        Me.RtmpdumpLayout.Controls.Add(Me.QualityCombo, 1, 1)
        Me.RtmpdumpLayout.Controls.Add(Me.LOptionCheck, 0, 1)
        Me.RtmpdumpLayout.Controls.Add(Me.WOptionCheck, 0, 5)
        Me.RtmpdumpLayout.Controls.Add(Me.NOptionText, 1, 2)
        Me.RtmpdumpLayout.Controls.Add(Me.AOptionText, 1, 3)
        Me.RtmpdumpLayout.Controls.Add(Me.YOptionText, 1, 4)
        Me.RtmpdumpLayout.Controls.Add(Me.WOptionText, 1, 5)
        Me.RtmpdumpLayout.Controls.Add(Me.VOptionCheck, 0, 6)
        Me.RtmpdumpLayout.Controls.Add(Me.COptionCheck, 2, 1)
        Me.RtmpdumpLayout.Controls.Add(Me.OutputNameText, 1, 7)
        Me.RtmpdumpLayout.Controls.Add(Me.OutputLabel, 0, 7)
        Me.RtmpdumpLayout.Controls.Add(Me.ExtensionLabel, 2, 7)
        Me.RtmpdumpLayout.Controls.Add(Me.COptionText, 3, 1)
        Me.RtmpdumpLayout.Controls.Add(Me.TestButton, 3, 7)
        Me.RtmpdumpLayout.Controls.Add(Me.OkButton, 4, 7)
        Me.RtmpdumpLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtmpdumpLayout.AutoScroll = True
        Me.RtmpdumpLayout.Location = New System.Drawing.Point(0, 0)
        Me.RtmpdumpLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.RtmpdumpLayout.Name = "tlpRtmpdump"
        Me.RtmpdumpLayout.RowCount = 9
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RtmpdumpLayout.Size = New System.Drawing.Size(615, 241)
        Me.RtmpdumpLayout.TabIndex = 11
        '
        'InstructionLabel
        '
        Me.InstructionLabel.AutoSize = True
        Me.RtmpdumpLayout.SetColumnSpan(Me.InstructionLabel, 5)
        Me.InstructionLabel.Location = New System.Drawing.Point(0, 0)
        Me.InstructionLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 8)
        Me.InstructionLabel.Name = "Label1"
        Me.InstructionLabel.Size = New System.Drawing.Size(604, 13)
        Me.InstructionLabel.TabIndex = 0
        Me.InstructionLabel.Text = "Please enter the required content for the rtmpdump --rtmp parameter:"
        '
        'YOptionCheck
        '
        Me.YOptionCheck.AutoSize = True
        Me.YOptionCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.YOptionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.YOptionCheck.Location = New System.Drawing.Point(0, 96)
        Me.YOptionCheck.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.YOptionCheck.Name = "chkY"
        Me.YOptionCheck.Size = New System.Drawing.Size(142, 17)
        Me.YOptionCheck.TabIndex = 4
        Me.YOptionCheck.Text = "playpath================="
        Me.YOptionCheck.UseVisualStyleBackColor = True
        '
        'AOptionCheck
        '
        Me.AOptionCheck.AutoSize = True
        Me.AOptionCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AOptionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.AOptionCheck.Location = New System.Drawing.Point(0, 72)
        Me.AOptionCheck.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.AOptionCheck.Name = "chkA"
        Me.AOptionCheck.Size = New System.Drawing.Size(142, 17)
        Me.AOptionCheck.TabIndex = 3
        Me.AOptionCheck.Text = "app====================="
        Me.AOptionCheck.UseVisualStyleBackColor = True
        '
        'NOptionCheck
        '
        Me.NOptionCheck.AutoSize = True
        Me.NOptionCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.NOptionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.NOptionCheck.Location = New System.Drawing.Point(0, 48)
        Me.NOptionCheck.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.NOptionCheck.Name = "chkN"
        Me.NOptionCheck.Size = New System.Drawing.Size(142, 17)
        Me.NOptionCheck.TabIndex = 1
        Me.NOptionCheck.Text = "host============ :"
        Me.NOptionCheck.UseVisualStyleBackColor = True
        '
        'LOptionCheck
        '
        Me.LOptionCheck.AutoSize = True
        Me.LOptionCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LOptionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.LOptionCheck.Location = New System.Drawing.Point(0, 24)
        Me.LOptionCheck.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.LOptionCheck.Name = "chkL"
        Me.LOptionCheck.Size = New System.Drawing.Size(142, 17)
        Me.LOptionCheck.TabIndex = 5
        Me.LOptionCheck.Text = "protocol ============="
        Me.LOptionCheck.UseVisualStyleBackColor = True
        '
        'WOptionCheck
        '
        Me.WOptionCheck.AutoSize = True
        Me.WOptionCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.WOptionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.WOptionCheck.Location = New System.Drawing.Point(0, 120)
        Me.WOptionCheck.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.WOptionCheck.Name = "chkW"
        Me.WOptionCheck.Size = New System.Drawing.Size(142, 17)
        Me.WOptionCheck.TabIndex = 6
        Me.WOptionCheck.Text = "swfurl ================"
        Me.WOptionCheck.UseVisualStyleBackColor = True
        '
        'NOptionText
        '
        Me.RtmpdumpLayout.SetColumnSpan(Me.NOptionText, 4)
        Me.NOptionText.Dock = System.Windows.Forms.DockStyle.Top
        Me.NOptionText.Enabled = False
        Me.NOptionText.Location = New System.Drawing.Point(148, 46)
        Me.NOptionText.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.NOptionText.Name = "txtN"
        Me.NOptionText.Size = New System.Drawing.Size(464, 20)
        Me.NOptionText.TabIndex = 8
        '
        'AOptionText
        '
        Me.RtmpdumpLayout.SetColumnSpan(Me.AOptionText, 4)
        Me.AOptionText.Dock = System.Windows.Forms.DockStyle.Top
        Me.AOptionText.Enabled = False
        Me.AOptionText.Location = New System.Drawing.Point(148, 70)
        Me.AOptionText.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.AOptionText.Name = "txtA"
        Me.AOptionText.Size = New System.Drawing.Size(464, 20)
        Me.AOptionText.TabIndex = 10
        '
        'YOptionText
        '
        Me.RtmpdumpLayout.SetColumnSpan(Me.YOptionText, 4)
        Me.YOptionText.Dock = System.Windows.Forms.DockStyle.Top
        Me.YOptionText.Enabled = False
        Me.YOptionText.Location = New System.Drawing.Point(148, 94)
        Me.YOptionText.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.YOptionText.Name = "txtY"
        Me.YOptionText.Size = New System.Drawing.Size(464, 20)
        Me.YOptionText.TabIndex = 11
        '
        'WOptionText
        '
        Me.RtmpdumpLayout.SetColumnSpan(Me.WOptionText, 4)
        Me.WOptionText.Dock = System.Windows.Forms.DockStyle.Top
        Me.WOptionText.Enabled = False
        Me.WOptionText.Location = New System.Drawing.Point(148, 118)
        Me.WOptionText.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.WOptionText.Name = "txtW"
        Me.WOptionText.Size = New System.Drawing.Size(464, 20)
        Me.WOptionText.TabIndex = 12
        '
        'VOptionCheck
        '
        Me.VOptionCheck.AutoSize = True
        Me.VOptionCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VOptionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.VOptionCheck.Location = New System.Drawing.Point(0, 144)
        Me.VOptionCheck.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.VOptionCheck.Name = "chkV"
        Me.VOptionCheck.Size = New System.Drawing.Size(142, 17)
        Me.VOptionCheck.TabIndex = 7
        Me.VOptionCheck.Text = "tcUrl=================="
        Me.VOptionCheck.UseVisualStyleBackColor = True
        '
        'COptionCheck
        '
        Me.COptionCheck.AutoSize = True
        Me.COptionCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.COptionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.COptionCheck.Location = New System.Drawing.Point(398, 24)
        Me.COptionCheck.Name = "chkC"
        Me.COptionCheck.Size = New System.Drawing.Size(45, 17)
        Me.COptionCheck.TabIndex = 2
        Me.COptionCheck.Text = "port):"
        Me.COptionCheck.UseVisualStyleBackColor = True
        '
        'OutputNameText
        '
        Me.OutputNameText.Dock = System.Windows.Forms.DockStyle.Top
        Me.OutputNameText.Location = New System.Drawing.Point(148, 165)
        Me.OutputNameText.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.OutputNameText.Name = "txtO"
        Me.OutputNameText.Size = New System.Drawing.Size(244, 20)
        Me.OutputNameText.TabIndex = 15
        '
        'OutputLabel
        '
        Me.OutputLabel.AutoSize = True
        Me.OutputLabel.Location = New System.Drawing.Point(0, 167)
        Me.OutputLabel.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.OutputLabel.Name = "Label2"
        Me.OutputLabel.Size = New System.Drawing.Size(130, 13)
        Me.OutputLabel.TabIndex = 16
        Me.OutputLabel.Text = "Destination filename:"
        '
        'ExtensionLabel
        '
        Me.ExtensionLabel.AutoSize = True
        Me.ExtensionLabel.Location = New System.Drawing.Point(395, 167)
        Me.ExtensionLabel.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.ExtensionLabel.Name = "Label3"
        Me.ExtensionLabel.Size = New System.Drawing.Size(21, 13)
        Me.ExtensionLabel.TabIndex = 17
        Me.ExtensionLabel.Text = "(*)"
        '
        'COptionText
        '
        Me.COptionText.Enabled = False
        Me.COptionText.Location = New System.Drawing.Point(449, 22)
        Me.COptionText.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.COptionText.MaxLength = 5
        Me.COptionText.Name = "txtC"
        Me.COptionText.Size = New System.Drawing.Size(48, 20)
        Me.COptionText.TabIndex = 9
        '
        'TestButton
        '
        Me.TestButton.AutoSize = True
        Me.TestButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.TestButton.Location = New System.Drawing.Point(449, 167)
        Me.TestButton.Name = "btnTest"
        Me.TestButton.Size = New System.Drawing.Size(82, 23)
        Me.TestButton.TabIndex = 14
        Me.TestButton.Text = "Test"
        Me.TestButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.AutoSize = True
        Me.OkButton.Location = New System.Drawing.Point(537, 167)
        Me.OkButton.Name = "btnOK"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 13
        Me.OkButton.Text = "Add to Queue"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CustomUrlConfigurator
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.RtmpdumpLayout)
        Me.Name = "CustomUrlConfigurator"
        Me.Size = New System.Drawing.Size(615, 241)
        Me.RtmpdumpLayout.ResumeLayout(False)
        Me.RtmpdumpLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents QualityCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RtmpdumpLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InstructionLabel As System.Windows.Forms.Label
    Friend WithEvents YOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents LOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents WOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents COptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents VOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NOptionText As System.Windows.Forms.TextBox
    Friend WithEvents AOptionText As System.Windows.Forms.TextBox
    Friend WithEvents YOptionText As System.Windows.Forms.TextBox
    Friend WithEvents WOptionText As System.Windows.Forms.TextBox
    Friend WithEvents COptionText As System.Windows.Forms.TextBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TestButton As System.Windows.Forms.Button
    Friend WithEvents OutputNameText As System.Windows.Forms.TextBox
    Friend WithEvents OutputLabel As System.Windows.Forms.Label
    Friend WithEvents ExtensionLabel As System.Windows.Forms.Label

End Class
