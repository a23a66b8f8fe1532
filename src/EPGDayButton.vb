''' <summary>
''' Labels a button with a day relative to today and, when clicked, points the program guide at that
''' day. The offset given to SetDayOffset must be set before the handle is created, since
''' CreateHandle builds the caption then: offsets above 1 show the title-cased weekday, and dates in
''' a later month than now get " (Month)" appended, with a comma first on the 1st. A click retitles
''' the enclosing EPGGrid form with the long date and asks each ProgramGuidePanel in its grid to
''' redraw for the offset.
''' </summary>
Public NotInheritable Class EPGDayButton
    Inherits Button
    Private dayOffset As Integer
    Public Sub New()
        MyBase.New()
        Me.AutoSize = True
    End Sub
    Public Function GetDayOffset() As Integer
        Return dayOffset
    End Function
    Public Sub SetDayOffset(value As Integer)
        dayOffset = value
    End Sub
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        Dim btnDate As Date = Date.Now.AddDays(GetDayOffset())
        If GetDayOffset() > 1 Then
            Me.Text = Functions.InvariantCulture.TextInfo.ToTitleCase(btnDate.ToString("dddd"))
        End If
        If btnDate.Day = 1 AndAlso (btnDate.Year > Now.Year OrElse (btnDate.Year = Now.Year AndAlso btnDate.Month > Now.Month)) Then
            Me.Text &= ","
        End If
        If btnDate.Year > Now.Year OrElse (btnDate.Year = Now.Year AndAlso btnDate.Month > Now.Month) Then Me.Text &= String.Format(" ({0:MMMM})", btnDate)
    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
        Dim formP As EPGGrid = Me.FindForm
        formP.Text = String.Format("TV guide - {0}", Date.Now.AddDays(Me.GetDayOffset()).ToLongDateString)
        For Each guidePanel As ProgramGuidePanel In formP.GetGrid().Controls.Cast(Of Control).Where(Function(ctrl) TypeOf ctrl Is ProgramGuidePanel).ToList()
            guidePanel.RequestRedraw(Me.GetDayOffset())
        Next
    End Sub
End Class
