''' <summary>
''' Flow panel that paints a tiled texture from ImageResources.edk over its client area after base
''' painting, only when visual styles are in use. Once its handle exists it turns on user painting
''' with double buffering and sets top and bottom padding of 7 and 6 pixels, overwriting any padding
''' assigned before the handle was created.
''' </summary>
Public NotInheritable Class PaddedTexturedFlowPanel
    Inherits FlowLayoutPanel
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        Me.Padding = New Padding(0, 7, 0, 6)
    End Sub
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Application.RenderWithVisualStyles Then
            Using brush As System.Drawing.TextureBrush = New TextureBrush(ImageResources.edk(), Drawing2D.WrapMode.Tile)
                e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        End If
    End Sub
End Class

''' <summary>
''' Same painting as the padded panel, but it leaves Padding untouched when its handle is created.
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
