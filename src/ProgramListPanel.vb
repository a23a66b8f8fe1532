Imports System.Windows.Forms.Layout

''' <summary>
''' Panel für die Übersichtscontainer einer Übersicht.
''' </summary>
Public NotInheritable Class ProgramListPanel
    Inherits TableLayoutPanel

    ''' <summary>
    ''' Window style bit ORed into every list's CreateParams. It is Shared and writable, so a change
    ''' affects lists created afterwards.
    ''' </summary>
    Public Shared CompositedStyle As Integer = &H2000000

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or CompositedStyle
            Return cp
        End Get
    End Property

    Public Sub New()
        'set the style for the table
        CellBorderStyle = TableLayoutPanelCellBorderStyle.[Single]
        [Margin] = New Padding(0)
        [Padding] = New Padding(0, 0, 10, 0)
        AutoScroll = True
        ' Starts hidden until RequestCallback shows it after adding it to the guide panel. Its
        ' width is the display width less 10, the same first margin ComputeWidth subtracts.
        Visible = False
        [Dock] = DockStyle.Left
        Width = AppHost.GetMainForm().GetGuidePage().GetDisplayAreaWidth() - 10
    End Sub
End Class
