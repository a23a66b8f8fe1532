<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EPGGrid
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gridScroller = New System.Windows.Forms.Panel()
        Me.grid = New System.Windows.Forms.TableLayoutPanel()
        Me.overall = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnYesterday = New Captvty.EPGDayButton()
        Me.btnToday = New Captvty.EPGDayButton()
        Me.btnTomorrow = New Captvty.EPGDayButton()
        Me.btn2Days = New Captvty.EPGDayButton()
        Me.btn3Days = New Captvty.EPGDayButton()
        Me.btn4Days = New Captvty.EPGDayButton()
        Me.btn5Days = New Captvty.EPGDayButton()
        Me.btn6Days = New Captvty.EPGDayButton()
        Me.ToolbarPanel1 = New Captvty.ToolbarPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpInfos = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblTeaser = New System.Windows.Forms.Label()
        Me.pctIllustration = New Captvty.IllustrationBox()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.lblDiffusionType = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblDiffusion = New System.Windows.Forms.Label()
        Me.panRecordButton = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.panSeparator = New System.Windows.Forms.Panel()
        Me.panWhiteRightPadding = New System.Windows.Forms.Panel()
        Me.panWhiteLeftPadding = New System.Windows.Forms.Panel()
        Me.gridScroller.SuspendLayout()
        Me.overall.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.ToolbarPanel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tlpInfos.SuspendLayout()
        CType(Me.pctIllustration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.panRecordButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'gridScroller
        '
        Me.gridScroller.AutoScroll = True
        Me.gridScroller.Controls.Add(Me.grid)
        Me.gridScroller.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridScroller.Location = New System.Drawing.Point(0, 0)
        Me.gridScroller.Margin = New System.Windows.Forms.Padding(0)
        Me.gridScroller.Name = "gridScroller"
        Me.gridScroller.Padding = New System.Windows.Forms.Padding(10)
        Me.gridScroller.Size = New System.Drawing.Size(528, 469)
        Me.gridScroller.TabIndex = 2
        '
        'grid
        '
        Me.grid.ColumnCount = 1
        Me.grid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.grid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.[Absolute], 20.0!))
        Me.grid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.[Absolute], 20.0!))
        Me.grid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.[Absolute], 20.0!))
        Me.grid.Dock = System.Windows.Forms.DockStyle.Left
        Me.grid.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns
        Me.grid.Location = New System.Drawing.Point(10, 10)
        Me.grid.Name = "grid"
        Me.grid.RowCount = 2
        Me.grid.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.grid.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.grid.Size = New System.Drawing.Size(405, 449)
        Me.grid.TabIndex = 0
        '
        'overall
        '
        Me.overall.ColumnCount = 1
        Me.overall.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.overall.Controls.Add(Me.FlowLayoutPanel1, 0, 0)
        Me.overall.Controls.Add(Me.ToolbarPanel1, 0, 2)
        Me.overall.Controls.Add(Me.TableLayoutPanel1, 0, 1)
        Me.overall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.overall.Location = New System.Drawing.Point(0, 0)
        Me.overall.Name = "overall"
        Me.overall.RowCount = 3
        Me.overall.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.overall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.overall.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.overall.Size = New System.Drawing.Size(759, 561)
        Me.overall.TabIndex = 3
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.Controls.Add(Me.btnYesterday)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnToday)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnTomorrow)
        Me.FlowLayoutPanel1.Controls.Add(Me.btn2Days)
        Me.FlowLayoutPanel1.Controls.Add(Me.btn3Days)
        Me.FlowLayoutPanel1.Controls.Add(Me.btn4Days)
        Me.FlowLayoutPanel1.Controls.Add(Me.btn5Days)
        Me.FlowLayoutPanel1.Controls.Add(Me.btn6Days)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(10)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(715, 46)
        Me.FlowLayoutPanel1.TabIndex = 3
        '
        'btnYesterday
        '
        Me.btnYesterday.AutoSize = True
        Me.btnYesterday.SetDayOffset(-1)
        Me.btnYesterday.Location = New System.Drawing.Point(10, 10)
        Me.btnYesterday.Margin = New System.Windows.Forms.Padding(0)
        Me.btnYesterday.Name = "btnYesterday"
        Me.btnYesterday.Size = New System.Drawing.Size(75, 26)
        Me.btnYesterday.TabIndex = 7
        Me.btnYesterday.Text = "Hier"
        Me.btnYesterday.UseVisualStyleBackColor = True
        '
        'btnToday
        '
        Me.btnToday.AutoSize = True
        Me.btnToday.SetDayOffset(0)
        Me.btnToday.Location = New System.Drawing.Point(95, 10)
        Me.btnToday.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnToday.Name = "btnToday"
        Me.btnToday.Size = New System.Drawing.Size(75, 26)
        Me.btnToday.TabIndex = 0
        Me.btnToday.Text = "Aujourd'hui"
        Me.btnToday.UseVisualStyleBackColor = True
        '
        'btnTomorrow
        '
        Me.btnTomorrow.AutoSize = True
        Me.btnTomorrow.SetDayOffset(1)
        Me.btnTomorrow.Location = New System.Drawing.Point(180, 10)
        Me.btnTomorrow.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnTomorrow.Name = "btnTomorrow"
        Me.btnTomorrow.Size = New System.Drawing.Size(75, 26)
        Me.btnTomorrow.TabIndex = 1
        Me.btnTomorrow.Text = "Jeudi"
        Me.btnTomorrow.UseVisualStyleBackColor = True
        '
        'btn2Days
        '
        Me.btn2Days.AutoSize = True
        Me.btn2Days.SetDayOffset(2)
        Me.btn2Days.Location = New System.Drawing.Point(265, 10)
        Me.btn2Days.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btn2Days.Name = "btn2Days"
        Me.btn2Days.Size = New System.Drawing.Size(80, 26)
        Me.btn2Days.TabIndex = 2
        Me.btn2Days.Text = "Vendredi"
        Me.btn2Days.UseVisualStyleBackColor = True
        '
        'btn3Days
        '
        Me.btn3Days.AutoSize = True
        Me.btn3Days.SetDayOffset(3)
        Me.btn3Days.Location = New System.Drawing.Point(355, 10)
        Me.btn3Days.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btn3Days.Name = "btn3Days"
        Me.btn3Days.Size = New System.Drawing.Size(80, 26)
        Me.btn3Days.TabIndex = 3
        Me.btn3Days.Text = "Samedi"
        Me.btn3Days.UseVisualStyleBackColor = True
        '
        'btn4Days
        '
        Me.btn4Days.AutoSize = True
        Me.btn4Days.SetDayOffset(4)
        Me.btn4Days.Location = New System.Drawing.Point(445, 10)
        Me.btn4Days.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btn4Days.Name = "btn4Days"
        Me.btn4Days.Size = New System.Drawing.Size(80, 26)
        Me.btn4Days.TabIndex = 4
        Me.btn4Days.Text = "Dimanche"
        Me.btn4Days.UseVisualStyleBackColor = True
        '
        'btn5Days
        '
        Me.btn5Days.AutoSize = True
        Me.btn5Days.SetDayOffset(5)
        Me.btn5Days.Location = New System.Drawing.Point(535, 10)
        Me.btn5Days.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btn5Days.Name = "btn5Days"
        Me.btn5Days.Size = New System.Drawing.Size(80, 26)
        Me.btn5Days.TabIndex = 5
        Me.btn5Days.Text = "Lundi"
        Me.btn5Days.UseVisualStyleBackColor = True
        '
        'btn6Days
        '
        Me.btn6Days.AutoSize = True
        Me.btn6Days.SetDayOffset(6)
        Me.btn6Days.Location = New System.Drawing.Point(625, 10)
        Me.btn6Days.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btn6Days.Name = "btn6Days"
        Me.btn6Days.Size = New System.Drawing.Size(80, 26)
        Me.btn6Days.TabIndex = 6
        Me.btn6Days.Text = "Mardi"
        Me.btn6Days.UseVisualStyleBackColor = True
        '
        'ToolbarPanel1
        '
        Me.ToolbarPanel1.AutoScroll = True
        Me.ToolbarPanel1.AutoSize = True
        Me.ToolbarPanel1.Controls.Add(Me.Label1)
        Me.ToolbarPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolbarPanel1.Location = New System.Drawing.Point(0, 515)
        Me.ToolbarPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolbarPanel1.Name = "ToolbarPanel1"
        Me.ToolbarPanel1.Size = New System.Drawing.Size(759, 46)
        Me.ToolbarPanel1.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(7, 10, 10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(739, 26)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Cliquez sur un programme pour afficher des informations à son sujet. Utilisez la " &
    "roulette de la souris pour vous déplacer verticalament, ou Maj + Roulette pour s" &
    "e déplacer latéralement."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 230.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.gridScroller, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tlpInfos, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.panSeparator, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 46)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(759, 469)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'tlpInfos
        '
        Me.tlpInfos.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.tlpInfos.ColumnCount = 1
        Me.tlpInfos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpInfos.Controls.Add(Me.lblTitle, 0, 0)
        Me.tlpInfos.Controls.Add(Me.lblTeaser, 0, 5)
        Me.tlpInfos.Controls.Add(Me.pctIllustration, 0, 2)
        Me.tlpInfos.Controls.Add(Me.lblSubtitle, 0, 1)
        Me.tlpInfos.Controls.Add(Me.lblDiffusionType, 0, 4)
        Me.tlpInfos.Controls.Add(Me.TableLayoutPanel2, 0, 3)
        Me.tlpInfos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpInfos.Location = New System.Drawing.Point(529, 0)
        Me.tlpInfos.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpInfos.Name = "tlpInfos"
        Me.tlpInfos.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.tlpInfos.RowCount = 6
        Me.tlpInfos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpInfos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpInfos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpInfos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpInfos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpInfos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpInfos.Size = New System.Drawing.Size(230, 469)
        Me.tlpInfos.TabIndex = 3
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(222, 26)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Titre de l'émission"
        Me.lblTitle.UseMnemonic = False
        '
        'lblTeaser
        '
        Me.lblTeaser.AutoSize = True
        Me.lblTeaser.Location = New System.Drawing.Point(3, 231)
        Me.lblTeaser.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblTeaser.Name = "lblTeaser"
        Me.lblTeaser.Size = New System.Drawing.Size(39, 13)
        Me.lblTeaser.TabIndex = 1
        Me.lblTeaser.Text = "label1"
        '
        'pctIllustration
        '
        Me.pctIllustration.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pctIllustration.Location = New System.Drawing.Point(0, 51)
        Me.pctIllustration.Margin = New System.Windows.Forms.Padding(0)
        Me.pctIllustration.Name = "pctIllustration"
        Me.pctIllustration.Size = New System.Drawing.Size(230, 129)
        Me.pctIllustration.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctIllustration.TabIndex = 2
        Me.pctIllustration.TabStop = False
        Me.pctIllustration.Visible = False
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Location = New System.Drawing.Point(3, 32)
        Me.lblSubtitle.Margin = New System.Windows.Forms.Padding(3, 0, 3, 6)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Size = New System.Drawing.Size(39, 13)
        Me.lblSubtitle.TabIndex = 3
        Me.lblSubtitle.Text = "label2"
        '
        'lblDiffusionType
        '
        Me.lblDiffusionType.AutoSize = True
        Me.lblDiffusionType.Location = New System.Drawing.Point(3, 212)
        Me.lblDiffusionType.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDiffusionType.Name = "lblDiffusionType"
        Me.lblDiffusionType.Size = New System.Drawing.Size(39, 13)
        Me.lblDiffusionType.TabIndex = 1
        Me.lblDiffusionType.Text = "label1"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.lblDiffusion, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.panRecordButton, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 183)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(230, 26)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'lblDiffusion
        '
        Me.lblDiffusion.AutoSize = True
        Me.lblDiffusion.Location = New System.Drawing.Point(3, 3)
        Me.lblDiffusion.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDiffusion.Name = "lblDiffusion"
        Me.lblDiffusion.Size = New System.Drawing.Size(58, 13)
        Me.lblDiffusion.TabIndex = 1
        Me.lblDiffusion.Text = "lblDiffusion"
        '
        'panRecordButton
        '
        Me.panRecordButton.AutoSize = True
        Me.panRecordButton.Controls.Add(Me.Button3)
        Me.panRecordButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panRecordButton.Location = New System.Drawing.Point(152, 0)
        Me.panRecordButton.Margin = New System.Windows.Forms.Padding(0)
        Me.panRecordButton.Name = "panRecordButton"
        Me.panRecordButton.Size = New System.Drawing.Size(78, 26)
        Me.panRecordButton.TabIndex = 2
        '
        'Button3
        '
        Me.Button3.AutoSize = True
        Me.Button3.Location = New System.Drawing.Point(0, 0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'panSeparator
        '
        Me.panSeparator.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.panSeparator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panSeparator.Location = New System.Drawing.Point(528, 0)
        Me.panSeparator.Margin = New System.Windows.Forms.Padding(0)
        Me.panSeparator.Name = "panSeparator"
        Me.panSeparator.Size = New System.Drawing.Size(1, 469)
        Me.panSeparator.TabIndex = 4
        '
        'panWhiteRightPadding
        '
        Me.panWhiteRightPadding.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panWhiteRightPadding.BackColor = System.Drawing.Color.Transparent
        Me.panWhiteRightPadding.Location = New System.Drawing.Point(445, 99)
        Me.panWhiteRightPadding.Margin = New System.Windows.Forms.Padding(0)
        Me.panWhiteRightPadding.Name = "panWhiteRightPadding"
        Me.panWhiteRightPadding.Size = New System.Drawing.Size(33, 363)
        Me.panWhiteRightPadding.TabIndex = 4
        '
        'panWhiteLeftPadding
        '
        Me.panWhiteLeftPadding.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.panWhiteLeftPadding.BackColor = System.Drawing.Color.Transparent
        Me.panWhiteLeftPadding.Location = New System.Drawing.Point(363, 99)
        Me.panWhiteLeftPadding.Margin = New System.Windows.Forms.Padding(0)
        Me.panWhiteLeftPadding.Name = "panWhiteLeftPadding"
        Me.panWhiteLeftPadding.Size = New System.Drawing.Size(33, 363)
        Me.panWhiteLeftPadding.TabIndex = 5
        Me.panWhiteLeftPadding.Visible = False
        '
        'EPGGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(759, 561)
        Me.Controls.Add(Me.panWhiteLeftPadding)
        Me.Controls.Add(Me.panWhiteRightPadding)
        Me.Controls.Add(Me.overall)
        Me.DoubleBuffered = True
        Me.Name = "EPGGrid"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.gridScroller.ResumeLayout(False)
        Me.overall.ResumeLayout(False)
        Me.overall.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ToolbarPanel1.ResumeLayout(False)
        Me.ToolbarPanel1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tlpInfos.ResumeLayout(False)
        Me.tlpInfos.PerformLayout()
        CType(Me.pctIllustration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.panRecordButton.ResumeLayout(False)
        Me.panRecordButton.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gridScroller As System.Windows.Forms.Panel 'Conteneur (pour scroll) de la grille
    Friend WithEvents grid As System.Windows.Forms.TableLayoutPanel 'Grille des programmes
    Friend WithEvents overall As System.Windows.Forms.TableLayoutPanel 'Conteneur de la grille et de la barre complémentaire
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnYesterday As Captvty.EPGDayButton
    Friend WithEvents btnToday As Captvty.EPGDayButton
    Friend WithEvents btn2Days As Captvty.EPGDayButton
    Friend WithEvents btn3Days As Captvty.EPGDayButton
    Friend WithEvents btn4Days As Captvty.EPGDayButton
    Friend WithEvents btn5Days As Captvty.EPGDayButton
    Friend WithEvents btn6Days As Captvty.EPGDayButton
    Friend WithEvents ToolbarPanel1 As Captvty.ToolbarPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlpInfos As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblTeaser As System.Windows.Forms.Label
    Friend WithEvents pctIllustration As Captvty.IllustrationBox 'Illustration du programme
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents panSeparator As System.Windows.Forms.Panel
    Friend WithEvents panWhiteRightPadding As System.Windows.Forms.Panel
    Friend WithEvents panWhiteLeftPadding As System.Windows.Forms.Panel
    Friend WithEvents lblDiffusion As System.Windows.Forms.Label
    Friend WithEvents lblDiffusionType As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panRecordButton As System.Windows.Forms.Panel
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents btnTomorrow As Captvty.EPGDayButton
End Class
