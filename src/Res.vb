Public NotInheritable Class AutoSizeComboBox
    Inherits ComboBox
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()

        If AppConfig.IsLegacyWindows Then

            Me.Margin = New Padding(Me.Margin.Left, Me.Margin.Top + 1, Me.Margin.Right, Me.Margin.Bottom)

        End If

        ' Runs only when the handle is created. Items added or a Font set afterwards do not resize
        ' the box until the handle is recreated.
        Dim maxWidth As Integer = 0, temp As Integer = 0
        For Each obj In Items
            temp = TextRenderer.MeasureText(CStr(obj), Font).Width
            If temp > maxWidth Then
                maxWidth = temp
            End If
        Next
        ' Widest item plus room for the drop-down scroll bar: 120 px text plus a 17 px bar gives
        ' 137.
        Width = maxWidth + SystemInformation.VerticalScrollBarWidth
        ' Throws ArgumentOutOfRangeException when Items is empty, so items must be added before
        ' the handle is created.
        SelectedIndex = 0
    End Sub
End Class


Public NotInheritable Class PlainComboBox
    Inherits ComboBox

    Sub New()
    End Sub

    ''' <summary>
    ''' Shows these entries, the first one selected, and unlocks the selector.
    ''' </summary>
    Public Sub FillItems(entries As String())
        Items.Clear()
        Items.AddRange(entries)
        SelectedIndex = 0
        Enabled = True
    End Sub

    ''' <summary>
    ''' Selects the current entry again, so that its list is loaded anew.
    ''' </summary>
    Public Sub pw()
        OnSelectionChangeCommitted(EventArgs.Empty)
    End Sub
End Class
