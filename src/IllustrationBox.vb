''' <summary>
''' The picture of the programme shown in the guide; images load asynchronously from their address.
''' </summary>
Public NotInheritable Class IllustrationBox
    Inherits PictureBox
End Class
