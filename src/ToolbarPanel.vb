''' <summary>
''' The textured bar at the foot of a window, holding a hint or buttons; it scrolls when they do
''' not fit.
''' </summary>
Public NotInheritable Class ToolbarPanel
    Inherits FlowLayoutPanel
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Application.RenderWithVisualStyles Then
            Using brush As Drawing.TextureBrush = New TextureBrush(ImageResources.edk(), Drawing2D.WrapMode.Tile)
                e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        End If
    End Sub
End Class
