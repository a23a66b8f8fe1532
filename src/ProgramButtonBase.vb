''' <summary>
''' A flat button with a second part at its right, where BarImage is drawn: a press there is told
''' apart from a press on the button itself (_posChangeControl, _changeDockStyle).
''' </summary>
Public Class ProgramButtonBase
    Inherits Button

    Protected _posChangeControl As Rectangle
    Protected _changeDockStyle As DockStyle = DockStyle.Left

    Public Property BarImage As Image
    ''' <summary>
    ''' Hides the right part; the whole button then acts as one.
    ''' </summary>
    Public Property [ReadOnly] As Boolean = True
    ''' <summary>
    ''' Draws the text grey, for what is over.
    ''' </summary>
    Public Property IsPast As Boolean
    Public Property IsPressed As Boolean

    Public Sub New()
        FlatStyle = FlatStyle.Flat
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        If IsPast Then ForeColor = SystemColors.GrayText
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If BarImage Is Nothing OrElse [ReadOnly] Then
            _posChangeControl = Rectangle.Empty
        Else
            _posChangeControl = New Rectangle(ClientSize.Width - BarImage.Width - 4, 0, BarImage.Width + 4, ClientSize.Height)
            e.Graphics.DrawImage(BarImage, _posChangeControl.X + 2, (ClientSize.Height - BarImage.Height) \ 2)
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(mevent As MouseEventArgs)
        IsPressed = True
        _changeDockStyle = If(_posChangeControl.Contains(mevent.Location), DockStyle.Right, DockStyle.Left)
        MyBase.OnMouseDown(mevent)
    End Sub

    ''' <summary>
    ''' The last press was on the right part.
    ''' </summary>
    Public Function IsRightPartPressed() As Boolean
        Return _changeDockStyle = DockStyle.Right
    End Function

    Protected Overrides Sub OnClick(e As EventArgs)
        IsPressed = False
        MyBase.OnClick(e)
    End Sub
End Class
