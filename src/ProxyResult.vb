''' <summary>
''' The answer of the proxy test: the response's headers and its body.
''' </summary>
Public Class ProxyResult
    Inherits Form

    Public Sub New(headers As Net.WebHeaderCollection, body As String)
        Text = Application.ProductName
        Size = New Size(600, 450)
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        Dim headersBox As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Top, .Height = 140}
        headersBox.Text = String.Join(Environment.NewLine, headers.AllKeys.Select(Function(key) key & ": " & headers(key)))
        Dim bodyBox As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = body}
        Dim closeButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.Add(bodyBox)
        Controls.Add(headersBox)
        Controls.Add(closeButton)
        AcceptButton = closeButton
    End Sub
End Class
