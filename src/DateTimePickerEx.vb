''' <summary>
''' A DateTimePicker whose ValueChanged can be held back while the code sets Value.
''' </summary>
Public NotInheritable Class DateTimePickerEx
    Inherits DateTimePicker

    Private _suppressValueChanged As Boolean

    ''' <summary>
    ''' True stops ValueChanged from being raised until adh(False).
    ''' </summary>
    Public Sub adh(value As Boolean)
        _suppressValueChanged = value
    End Sub

    Protected Overrides Sub OnValueChanged(eventargs As EventArgs)
        If Not _suppressValueChanged Then MyBase.OnValueChanged(eventargs)
    End Sub
End Class
