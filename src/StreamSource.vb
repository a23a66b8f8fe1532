''' <summary>
''' The live stream a recording reads: its address, and how the provider gives it.
''' </summary>
Public NotInheritable Class StreamSource

    Private ReadOnly _address As String
    Private _customCommandEnabled As Boolean
    Private _isTarget As Boolean

    Public Sub New(address As String)
        _address = address
    End Sub

    Public Function GetAddress() As String
        Return _address
    End Function

    ''' <summary>
    ''' The provider's channel settings ask for the user's own command.
    ''' </summary>
    Public Sub SetCustomCommandEnabled(value As Boolean)
        _customCommandEnabled = value
    End Sub

    ''' <summary>
    ''' The address is the stream itself, not a page that leads to it.
    ''' </summary>
    Public Sub SetIsTarget(value As Boolean)
        _isTarget = value
    End Sub

End Class
