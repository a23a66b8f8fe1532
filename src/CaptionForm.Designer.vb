<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaptionForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.IconPicture = New System.Windows.Forms.PictureBox
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.MainWindowWorker = New System.ComponentModel.BackgroundWorker
        Me.ProcessWorker = New System.ComponentModel.BackgroundWorker
        Me.FadeTimer = New System.Windows.Forms.Timer(Me._components)
        Me.LayoutPanel.SuspendLayout()
        CType(Me.IconPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.AutoSize = True
        Me.LayoutPanel.ColumnCount = 2
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 283.0!))
        Me.LayoutPanel.Controls.Add(Me.IconPicture, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.TitleLabel, 1, 0)
        Me.LayoutPanel.Controls.Add(Me.MessageLabel, 1, 1)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutPanel.Location = New System.Drawing.Point(8, 8)
        Me.LayoutPanel.Name = "tlp"
        Me.LayoutPanel.RowCount = 2
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.Size = New System.Drawing.Size(315, 41)
        Me.LayoutPanel.TabIndex = 0
        '
        'IconPicture
        '
        Me.IconPicture.Image = CType(ImageResources.eev, System.Drawing.Image)
        Me.IconPicture.Location = New System.Drawing.Point(0, 4)
        Me.IconPicture.Margin = New System.Windows.Forms.Padding(0, 4, 4, 0)
        Me.IconPicture.Name = "PictureBox1"
        Me.LayoutPanel.SetRowSpan(Me.IconPicture, 2)
        Me.IconPicture.Size = New System.Drawing.Size(32, 32)
        Me.IconPicture.TabIndex = 0
        Me.IconPicture.TabStop = False
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Font = New System.Drawing.Font("Segoe/Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TitleLabel.Location = New System.Drawing.Point(36, 0)
        Me.TitleLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New System.Drawing.Size(283, 22)
        Me.TitleLabel.TabIndex = 1
        Me.TitleLabel.Text = "DropOSDTitle"
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoSize = True
        Me.MessageLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MessageLabel.Location = New System.Drawing.Point(37, 22)
        Me.MessageLabel.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.MessageLabel.Name = "Label2"
        Me.MessageLabel.Size = New System.Drawing.Size(282, 16)
        Me.MessageLabel.TabIndex = 2
        Me.MessageLabel.Text = "DropOSDSubTitle"
        '
        'MainWindowWorker
        '
        '
        'ProcessWorker
        '
        '
        'FadeTimer
        '
        Me.FadeTimer.Interval = 10
        '
        'CaptionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(331, 59)
        Me.ControlBox = False
        Me.Controls.Add(Me.LayoutPanel)
        Me.Font = New System.Drawing.Font("Segoe/Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "OSD"
        Me.Opacity = 0
        Me.Padding = New System.Windows.Forms.Padding(8, 8, 8, 10)
        Me.ShowInTaskbar = False
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        CType(Me.IconPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents IconPicture As System.Windows.Forms.PictureBox
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents MainWindowWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProcessWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents FadeTimer As System.Windows.Forms.Timer
End Class
