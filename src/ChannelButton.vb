''' <summary>
''' A channel of the main window's channel panel.
''' </summary>
Public Class ChannelButton
    Inherits Button

    Friend Property Channel As AppData.Channel

    Public Function buq() As UInteger
        Return CUInt(Channel)
    End Function
End Class
