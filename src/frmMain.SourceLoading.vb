' Starts loading one source at a time and sets up the filter combo for it. Every Load…_Click
' handler except the Bravo one clears lsvResults and the Catalog lists for its source. Each one
' builds a new BW_Working that carries the clicked button's Key as Source, attaches that source's
' DoWork, ProgressChanged and RunWorkerCompleted handlers, starts it and disables cmbLV_Filter;
' most of them also swap tlpStart for tlpAllSeries. The mnu…_Click handlers only replace the items
' of cmbLV_Filter and select the first one. They leave the combo disabled when they add a single
' word and enable it when they add a Catalog array. cmdAllSeriesClose_Click reverses the panel
' swap and sends focus back to the search box.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses on LoadIndia_Click, LoadHotel_Click and LoadMike_Click
    ''' bind to cmdIndia, cmdHotel and cmdMike; assigning a new button to one of these fields moves
    ''' the handler to that button.
    ''' </summary>
    Friend WithEvents cmdIndia As ButtonEx
    Friend WithEvents cmdHotel As ButtonEx
    Friend WithEvents cmdMike As ButtonEx
    Friend WithEvents chkShowSearch As CheckBox
    Friend WithEvents tlpSearch As TableLayoutPanel
    Friend WithEvents cmdNovember As ButtonEx
    Friend WithEvents tpgSeries As TabPage
    Friend WithEvents lsvSeries As ListViewEx
    Friend WithEvents lblHeader As Label
    Friend WithEvents lblSubHeader As Label
    Friend WithEvents lblDetails As Label
    Friend WithEvents lblNotes As Label
    Friend WithEvents lblStatus As Label
    Friend WithEvents lblProgress As Label
    Friend WithEvents lblCount As Label
    Friend WithEvents lblTotal As Label
    Friend WithEvents lblSelected As Label
    Friend WithEvents lblSize As Label
    Friend WithEvents lblDuration As Label
    Friend WithEvents lblDate As Label
    Friend WithEvents lblSource As Label
    Friend WithEvents lblHint As Label
    Friend WithEvents tlpInfo As TableLayoutPanel
    Friend WithEvents tabSeries As TabControlEx
    Friend WithEvents mnuOptionsIntegrate As ToolStripMenuItemEx
    Friend WithEvents lblAllSeries As Label

#Region " ToolTip "

    Public WithEvents tt As ToolTip

#End Region

#Region " All Series Events "

    ''' <summary>
    ''' Both FF calls run before any panel changes. The empty Catch lets the panel close even if
    ''' either call throws, but if CancelAsync throws, ResumeSignal.Set is skipped.
    ''' </summary>
    Private Sub cmdAllSeriesClose_Click(sender As Object, e As EventArgs)

        'Stop the running list worker
        Try
            FF.CancelAsync()
            FF.ResumeSignal.Set()
        Catch
        End Try
        'Hide the All series panel
        tlpAllSeries.Visible = False
        ' The count panel is hidden along with the All series panel, and tlpMain is shown again,
        ' so the form returns to the layout it had before a load started.
        tlpSeriesCount.Visible = False
        tlpMain.Visible = True
        'Clear the searchbox text
        txtSearch.Text = String.Empty
        'Put focus on the Search textbox so that you can start typing right away.
        txtSearch.Focus()

    End Sub

#End Region

#Region " Sources "

    Private Sub LoadAlpha_Click(sender As Object, e As EventArgs)
        'Clear the lists
        lsvResults.ClearAll(True)
        ' Alpha, Charlie, Delta and Hotel all clear these same two SharedNames and SharedLinks
        ' lists, so starting any of them discards whatever the previous one of those sources left
        ' there.
        Catalog.SharedNames.Clear()
        Catalog.SharedLinks.Clear()
        'Report progress and hand the source of the clicked button to the worker
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        ' All three handlers are attached before RunWorkerAsync is called below, so the worker
        ' cannot raise an event before a handler is listening for it.
        AddHandler worker.DoWork, AddressOf AlphaWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf AlphaWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf AlphaWorker_RunWorkerCompleted
        ' The panels are swapped before the worker starts, so tlpAllSeries is already visible when
        ' the first progress report arrives.
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        'Start the BackgroundWorker
        worker.RunWorkerAsync()
        'While the BackgroundWorker is running, disable the filter list
        cmbLV_Filter.Enabled = False
    End Sub

    ''' <summary>
    ''' SelectedIndex = 0 throws ArgumentOutOfRangeException if the added array is empty, so every
    ''' Catalog array used by these menu handlers must hold at least one item.
    ''' </summary>
    Private Sub mnuAlphaDefault_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.DefaultFilters)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuAlphaExtended_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.DefaultFilters)
        ' The source-specific filters are appended after the defaults, so index 0 still selects
        ' the first default filter whenever DefaultFilters is non-empty.
        cmbLV_Filter.Items.AddRange(Catalog.AlphaFilters)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    ''' <summary>
    ''' Unlike the other loaders, this one clears neither lsvResults nor any Catalog list and does
    ''' not swap panels. It reduces the combo to one disabled item and selects that item after the
    ''' worker has been started.
    ''' </summary>
    Private Sub LoadBravo_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339650011))
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf BravoWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf BravoWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf BravoWorker_RunWorkerCompleted
        worker.RunWorkerAsync()
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    Private Sub mnuBravoExtended_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.DefaultFilters)
        cmbLV_Filter.Items.AddRange(Catalog.BravoFilters)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    ''' <summary>
    ''' Leaves the combo with exactly one item and disabled, so the user cannot pick another filter
    ''' until a different menu handler repopulates it. The same SpecialWord key is used by the
    ''' single-item handlers for Bravo, Delta, India and Kilo and as Foxtrot's seed name.
    ''' </summary>
    Private Sub mnuBravoAll_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339664538))
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The combo is disabled while its items are replaced and becomes usable only after its first
    ''' item has been selected.
    ''' </summary>
    Private Sub mnuBravoCategories_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.BravoCategories)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuBravoGenres_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.BravoGenres)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuBravoAllGenres_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339664538))
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    Private Sub LoadCharlie_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        Catalog.SharedNames.Clear()
        Catalog.SharedLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf CharlieWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf CharlieWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf CharlieWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    Private Sub LoadDelta_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        Catalog.SharedNames.Clear()
        Catalog.SharedLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf DeltaWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf DeltaWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf DeltaWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    Private Sub mnuDeltaAll_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339664538))
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' One name and one link are seeded at the same index, so EchoNames and EchoLinks start with
    ''' equal counts and the combo below always has an item at index 0.
    ''' </summary>
    Private Sub LoadEcho_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        Catalog.EchoNames.Clear()
        Catalog.EchoLinks.Clear()
        Catalog.EchoNames.Add(Words.SpecialWord(-339649844))
        Catalog.EchoLinks.Add(Words.SpecialWord(-339649810))
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf EchoWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf EchoWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf EchoWorker_RunWorkerCompleted
        ' Echo, like Foxtrot and Bravo, leaves tlpStart and tlpAllSeries as they are, so the
        ' panels do not switch when this source loads.
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        ' ToArray copies the list as it stands when this line runs; names added to EchoNames later
        ' do not appear in the combo.
        cmbLV_Filter.Items.AddRange(Catalog.EchoNames.ToArray())
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    Private Sub LoadFoxtrot_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        Catalog.FoxtrotNames.Clear()
        Catalog.FoxtrotLinks.Clear()
        ' The seed keeps FoxtrotNames and FoxtrotLinks the same length, with an empty link paired
        ' to the first name, and guarantees that SelectedIndex = 0 below is valid.
        Catalog.FoxtrotNames.Add(Words.SpecialWord(-339664538))
        Catalog.FoxtrotLinks.Add(String.Empty)
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf FoxtrotWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf FoxtrotWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf FoxtrotWorker_RunWorkerCompleted
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.FoxtrotNames.ToArray())
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    Private Sub mnuFoxtrotDefault_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.DefaultFilters)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub LoadGolf_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        ' Golf clears only its own GolfNames and GolfLinks lists, so the SharedNames and
        ' SharedLinks lists used by other sources keep their contents.
        Catalog.GolfNames.Clear()
        Catalog.GolfLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf GolfWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf GolfWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf GolfWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    Private Sub mnuGolfCustom_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        ' The combo gets a snapshot of GolfFilterList taken at click time; if that list is empty,
        ' SelectedIndex = 0 throws.
        cmbLV_Filter.Items.AddRange(Catalog.GolfFilterList.ToArray())
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuGolfCategories_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.GolfCategories)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuGolfGenres_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.GolfGenres)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuGolfDefault_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.DefaultFilters)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    ''' <summary>
    ''' The Handles clause wires this method to cmdHotel.Click, so the sender is always that
    ''' ButtonEx and the cast to ButtonEx succeeds.
    ''' </summary>
    Private Sub LoadHotel_Click(sender As Object, e As EventArgs) Handles cmdHotel.Click
        lsvResults.ClearAll(True)
        Catalog.SharedNames.Clear()
        Catalog.SharedLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf HotelWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf HotelWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf HotelWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    ''' <summary>
    ''' Also bound by Handles, to cmdIndia.Click. It clears the India lists rather than the shared
    ''' ones.
    ''' </summary>
    Private Sub LoadIndia_Click(sender As Object, e As EventArgs) Handles cmdIndia.Click
        lsvResults.ClearAll(True)
        Catalog.IndiaNames.Clear()
        Catalog.IndiaLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf IndiaWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf IndiaWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf IndiaWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    Private Sub mnuIndiaAll_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339664538))
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Three India menu handlers reduce the combo to the same single disabled item. Only
    ''' mnuIndiaCategories_Click leaves it enabled with a choice.
    ''' </summary>
    Private Sub mnuIndiaAllGenres_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339664538))
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    Private Sub mnuIndiaCategories_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.IndiaCategories)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuIndiaAllCategories_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339664538))
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Juliet clears a third list, JulietDetails, along with its names and links, so all three
    ''' start empty for the new worker.
    ''' </summary>
    Private Sub LoadJuliet_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        Catalog.JulietNames.Clear()
        Catalog.JulietLinks.Clear()
        Catalog.JulietDetails.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf JulietWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf JulietWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf JulietWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    Private Sub mnuJulietDefault_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.DefaultFilters)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub LoadKilo_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        Catalog.KiloNames.Clear()
        Catalog.KiloLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf KiloWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf KiloWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf KiloWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    ''' <summary>
    ''' Same single-item, disabled pattern as the other "All" handlers; mnuKiloCategories_Click and
    ''' mnuKiloGenres_Click are the Kilo handlers that re-enable the combo.
    ''' </summary>
    Private Sub mnuKiloAll_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Enabled = False
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.Add(Words.SpecialWord(-339664538))
        cmbLV_Filter.SelectedIndex = 0
    End Sub

    Private Sub mnuKiloCategories_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.KiloCategories)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    Private Sub mnuKiloGenres_Click(sender As Object, e As EventArgs)
        cmbLV_Filter.Items.Clear()
        cmbLV_Filter.Items.AddRange(Catalog.KiloGenres)
        cmbLV_Filter.SelectedIndex = 0
        cmbLV_Filter.Enabled = True
    End Sub

    ''' <summary>
    ''' Lima follows the full pattern: it clears its own lists, swaps to tlpAllSeries and disables
    ''' the combo, which no Lima menu handler here re-enables.
    ''' </summary>
    Private Sub LoadLima_Click(sender As Object, e As EventArgs)
        lsvResults.ClearAll(True)
        Catalog.LimaNames.Clear()
        Catalog.LimaLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf LimaWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf LimaWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf LimaWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

    ''' <summary>
    ''' Bound by Handles to cmdMike.Click. It clears MikeNames and MikeLinks before the worker
    ''' starts, so nothing from an earlier Mike load carries over.
    ''' </summary>
    Private Sub LoadMike_Click(sender As Object, e As EventArgs) Handles cmdMike.Click
        lsvResults.ClearAll(True)
        Catalog.MikeNames.Clear()
        Catalog.MikeLinks.Clear()
        Dim worker As New BW_Working With {.WorkerReportsProgress = True, .Source = CType(sender, ButtonEx).Key}
        AddHandler worker.DoWork, AddressOf MikeWorker_DoWork
        AddHandler worker.ProgressChanged, AddressOf MikeWorker_ProgressChanged
        AddHandler worker.RunWorkerCompleted, AddressOf MikeWorker_RunWorkerCompleted
        tlpStart.Visible = False
        tlpAllSeries.Visible = True
        cmdMain_All.Focus()
        worker.RunWorkerAsync()
        cmbLV_Filter.Enabled = False
    End Sub

#End Region

End Class
