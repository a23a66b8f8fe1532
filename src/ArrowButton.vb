''' <summary>
''' Renders a flat, auto-sized link-style button: its text, a horizontal line running from after the
''' text to near the right edge, and one of two images at the left, chosen by the showArrow flag.
''' Styling is forced in OnCreateControl, painting and focus drawing happen in OnPaint, and
''' UpdateArrow switches the image and repaints at once.
''' </summary>
Public NotInheritable Class ArrowButton
    Inherits Button

    Private showArrow As Boolean = True

    Public Function GetShowArrow() As Boolean
        Return Me.showArrow
    End Function

    Public Sub SetShowArrow(value As Boolean)
        Me.showArrow = value
    End Sub

    ''' <summary>
    ''' Overrides any designer values at creation; hover colour equals BackColor so hovering shows
    ''' no change, and the left padding of the edj image width minus 6 leaves room for the image
    ''' drawn at x = 0.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        MyBase.FlatStyle = FlatStyle.Flat
        MyBase.FlatAppearance.BorderSize = 0
        MyBase.FlatAppearance.MouseOverBackColor = MyBase.BackColor
        MyBase.TextAlign = ContentAlignment.MiddleLeft
        MyBase.Font = New Font(MyBase.Font.FontFamily, AppConfig.FontSize, FontStyle.Regular)
        MyBase.ForeColor = Color.FromArgb(0, 51, 153)
        MyBase.AutoSize = True
        MyBase.Padding = New Padding((ImageResources.edj.Width - 6), 0, 0, 0)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        Dim textSize As Size = TextRenderer.MeasureText(e.Graphics, MyBase.Text, MyBase.Font)
        Using linePen As New Pen(MyBase.ForeColor)
            ' Height / 2 is floating division and the Point takes Integers, so Height 23 gives
            ' 11.5 + 1 = 12.5, rounded to 12.
            e.Graphics.DrawLine(linePen, New Point(textSize.Width + ImageResources.edv.Width, MyBase.Height / 2 + 1),
                                New Point(MyBase.Width - 8, MyBase.Height / 2 + 1))
        End Using

        If MyBase.Focused Then ControlPaint.DrawFocusRectangle(e.Graphics, MyBase.ClientRectangle)
        If Me.GetShowArrow() Then
            ' Centres the image vertically: Height 23 with a 16-pixel image gives 11.5 - 8 = 3.5,
            ' raised by Ceiling to 4.
            e.Graphics.DrawImage(ImageResources.edv, 0, CInt(Math.Ceiling(MyBase.Height / 2 - ImageResources.edv.Height / 2)))
            Exit Sub
        End If
        e.Graphics.DrawImage(ImageResources.edj, 0, CInt(Math.Ceiling(MyBase.Height / 2 - ImageResources.edj.Height / 2)))
    End Sub

    ''' <summary>
    ''' Disables the base focus cues; OnPaint draws its own focus rectangle over the whole client
    ''' area instead.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef e As Message)
        ' Message &H20 is handled here and not passed to the base handler, with the result set to
        ' zero.
        If e.Msg = &H20 Then
            Captvty.Functions.cgs(CInt(Captvty.Functions.cgs(0, &H7F89)))
            e.Result = IntPtr.Zero
        Else
            MyBase.WndProc(e)
        End If
    End Sub

    ''' <summary>
    ''' Refresh repaints immediately; calling SetShowArrow alone would not redraw the control.
    ''' </summary>
    Protected Friend Sub UpdateArrow(value As Boolean)
        Me.SetShowArrow(value)
        MyBase.Refresh()
    End Sub

End Class
