''' <summary>
''' A failure told to the user: a message and, when known, the tool's own error details.
''' </summary>
Public NotInheritable Class ErrorReport
    Private ReadOnly _owner As IWin32Window
    Public Message As String
    Public Details As String

    ''' <param name="owner">The window the report is shown over, or Nothing.</param>
    Public Sub New(ByVal owner As IWin32Window)
        _owner = owner
    End Sub

    Public Sub ShowReport()
        Dim text As String = Message
        If Not String.IsNullOrEmpty(Details) Then text &= Environment.NewLine & Environment.NewLine & Details
        MessageBox.Show(_owner, text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Class
