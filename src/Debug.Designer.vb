<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Debug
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Debug))
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.GetHeaderLabel = New System.Windows.Forms.Label()
        Me.GetCloseButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtLog
        '
        Me.txtLog.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLog.Location = New System.Drawing.Point(12, 67)
        Me.txtLog.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ReadOnly = True
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.Size = New System.Drawing.Size(544, 242)
        Me.txtLog.TabIndex = 0
        '
        'GetHeaderLabel
        '
        Me.GetHeaderLabel.Location = New System.Drawing.Point(9, 9)
        Me.GetHeaderLabel.Name = "Label1"
        Me.GetHeaderLabel.Size = New System.Drawing.Size(547, 54)
        Me.GetHeaderLabel.TabIndex = 1
        Me.GetHeaderLabel.Text = resources.GetString("Label1.Text")
        '
        'GetCloseButton
        '
        Me.GetCloseButton.Location = New System.Drawing.Point(469, 316)
        Me.GetCloseButton.Name = "btnClose"
        Me.GetCloseButton.Size = New System.Drawing.Size(87, 28)
        Me.GetCloseButton.TabIndex = 2
        Me.GetCloseButton.Text = "&Close"
        Me.GetCloseButton.UseVisualStyleBackColor = True
        '
        'Debug
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 356)
        Me.Controls.Add(Me.GetCloseButton)
        Me.Controls.Add(Me.GetHeaderLabel)
        Me.Controls.Add(Me.txtLog)
        Me.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "Debug"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Player Debug"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents GetHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents GetCloseButton As System.Windows.Forms.Button
End Class
