''' <summary>
''' Asks which of a programme's sources to take, and whether to keep that choice.
''' </summary>
Public Class ImageResolver
    Inherits Form

    Private ReadOnly _owner As IWin32Window
    Private ReadOnly _sources As List(Of Main.ImageSource)
    Private ReadOnly _choices As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly _remember As New CheckBox With {.Dock = DockStyle.Bottom, .Text = "Always take this quality"}

    Public Sub New(owner As IWin32Window, defPath As String, airDate As Date, sources As List(Of Main.ImageSource), askAlways As Boolean)
        _owner = owner
        _sources = sources
        Text = Application.ProductName
        Size = New Size(420, 300)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        For Each source As Main.ImageSource In sources
            _choices.Items.Add(If(String.IsNullOrEmpty(source.Description), source.Name, source.Name & " - " & source.Description))
            If source.Path = defPath Then _choices.SelectedIndex = _choices.Items.Count - 1
        Next
        If _choices.SelectedIndex < 0 AndAlso _choices.Items.Count > 0 Then _choices.SelectedIndex = 0
        _remember.Visible = Not askAlways
        Dim okButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        AddHandler _choices.DoubleClick, Sub() DialogResult = DialogResult.OK
        Controls.Add(_choices)
        Controls.Add(_remember)
        Controls.Add(okButton)
        AcceptButton = okButton
    End Sub

    ''' <summary>
    ''' Shows the choices; the address of the source taken, or Nothing.
    ''' </summary>
    Public Function ShowChoices() As String
        If ShowDialog(_owner) <> DialogResult.OK OrElse _choices.SelectedIndex < 0 Then Return Nothing
        Return _sources(_choices.SelectedIndex).Path
    End Function

    ''' <summary>
    ''' The choice is to be kept.
    ''' </summary>
    Public Function GetChoice() As Boolean
        Return _remember.Checked
    End Function
End Class
