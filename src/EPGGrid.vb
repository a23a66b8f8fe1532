''' <summary>
''' Builds a TV program guide window with one column per channel: logo in row 0 and program cell in
''' row 1. The constructor sizes the form to a fraction of the screen's working area, puts the
''' current date in the title and takes the main window's icon. On load, the form lays out white
''' padding strips, empties the grid and refills it from the main window's channel buttons. Each
''' grid column gets the fixed width from CellWidth.
''' </summary>
Public Class EPGGrid

    Public Sub New()
        BackColor = Color.White
        Font = SystemFonts.MessageBoxFont

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Size = New Size(CInt(SystemInformation.WorkingArea.Width * 5 / 6), CInt(SystemInformation.WorkingArea.Height * 3 / 5))
        ' The date is read once, when the form is constructed.
        Me.Text = "Programmes au " & DateTime.Now.ToLongDateString
        Me.Icon = AppHost.Instance.MainWindow.Icon
    End Sub

    'Partie concernée par la grille
    Friend Function CellWidth() As Integer
        Return Functions.ScaleDpi(180)
    End Function
    Friend Function GetSizeText() As String
        Return Functions.ScaleDpi(230) & "x" & Functions.ScaleDpi(129)
    End Function
    Friend Function GetGrid() As TableLayoutPanel
        Return grid
    End Function

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles Me.Load
        panWhiteLeftPadding.Location = New Point(0, FlowLayoutPanel1.Height)
        ' The height leaves out the horizontal scroll bar, so the strip does not cover it.
        panWhiteLeftPadding.Size = New Size(10, gridScroller.Height - SystemInformation.HorizontalScrollBarHeight)
        panWhiteRightPadding.Location = New Point(gridScroller.Width - 10, FlowLayoutPanel1.Height)
        panWhiteRightPadding.Size = New Size(10, gridScroller.Height - SystemInformation.HorizontalScrollBarHeight)
        Me.MinimumSize = New Size(800, 300)

        'Vidage de la grille
        grid.Controls.Clear()
        grid.ColumnStyles.Clear()
        ' Starting from zero lets each increment below give the index of the new column.
        grid.ColumnCount = 0
        grid.AutoSize = True

        'Infos émission; on vide
        lblSubtitle.Text = Nothing
        lblDiffusion.Text = Nothing
        lblDiffusionType.Text = Nothing
        lblTeaser.Text = Nothing

        'Ajout de tous les boutons chaînes (de façon inversée)
        For Each c As ChannelButton In AppHost.Instance.MainWindow.horizontalButtonsPanel.Controls.Cast(Of ChannelButton).Reverse()
            ' Buttons with no TVDBID get no column. "12;34" gives two columns with logos built
            ' from 12 and 34, while a single id uses the button's ChannelId.
            If Not String.IsNullOrEmpty(c.TVDBID) Then
                Dim ids As String() = c.TVDBID.Split(";"c)
                For b As Integer = 0 To ids.Length - 1
                    Dim logo As ChannelLogo
                    grid.ColumnCount += 1
                    If ids.Length = 1 Then
                        logo = New ChannelLogo(c.ChannelId, False)
                    Else
                        logo = New ChannelLogo(CUInt(ids(b)), True)
                    End If
                    grid.Controls.Add(logo, grid.ColumnCount - 1, 0)
                    ' The index b tells the cell which of the button's ids this column is for.
                    grid.Controls.Add(New ProgramCell(c, b), grid.ColumnCount - 1, 1) 'Création des cases des programmes
                    grid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(Windows.Forms.SizeType.Absolute, CellWidth))
                Next b
            End If
        Next
    End Sub

End Class
