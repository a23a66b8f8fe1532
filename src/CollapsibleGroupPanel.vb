''' <summary>
''' Shows a header ArrowButton in row 0 and a caller-supplied control in row 1, which fills the
''' remaining height; clicking the header toggles that control's visibility. Every expand, collapse
''' or toggle call goes through SetExpanded, which stores the flag, shows or hides the control at
''' cell (0,1) and updates the arrow, so content must be in that cell first. ToggleExpanded also
''' needs a TableLayoutPanel parent and an owning form, and turns on parent scrolling once the form
''' is as tall as the screen's working area.
''' </summary>
Public NotInheritable Class CollapsibleGroupPanel
    Inherits TableLayoutPanel
    Private m_expanded As Boolean
    Private WithEvents m_GroupLabel As ArrowButton
    Sub New()
        m_GroupLabel = New ArrowButton With {.Dock = DockStyle.Top, .Margin = New Padding(1, 0, 3, 6)}
        Me.Controls.Add(m_GroupLabel, 0, 0)
        Me.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Me.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        Me.Margin = New Padding(0, 15, 0, 0)
    End Sub
    Public Function IsExpanded() As Boolean
        Return m_expanded
    End Function

    Public Function GetLabelText() As String
        Return m_GroupLabel.Text
    End Function

    Public Sub SetLabelText(ByVal value As String)
        m_GroupLabel.Text = value
    End Sub

    Private Sub m_GroupLabel_Click(sender As Object, e As EventArgs) Handles m_GroupLabel.Click
        ToggleExpanded()
    End Sub

    Public Sub ToggleExpanded()
        SetExpanded(Not IsExpanded())
        DirectCast(Me.Parent, TableLayoutPanel).AutoScroll = (Me.FindForm.Height >= SystemInformation.WorkingArea.Height)
    End Sub

    Public Sub Collapse()
        SetExpanded(False)
    End Sub

    Public Sub Expand()
        SetExpanded(True)
    End Sub

    Private Sub SetExpanded(ByVal expanded As Boolean)
        m_expanded = expanded
        GetControlFromPosition(0, 1).Visible = expanded
        m_GroupLabel.UpdateArrow(expanded)
    End Sub

End Class
