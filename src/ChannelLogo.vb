''' <summary>
''' The head of a guide column: the channel's logo from AppData.LogoCache, or a blank image. A
''' column of a button with several guide ids carries that guide id, which is no channel of the
''' cache.
''' </summary>
Public NotInheritable Class ChannelLogo
    Inherits PictureBox

    Public Sub New(channelId As UInteger, isGuideId As Boolean)
        SizeMode = PictureBoxSizeMode.CenterImage
        Dock = DockStyle.Fill
        Margin = New Padding(0)
        Height = Functions.ScaleDpi(50)
        Dim logo As Bitmap = Nothing
        If isGuideId OrElse Not AppData.LogoCache.TryGetValue(CInt(channelId), logo) Then
            logo = New Bitmap(Functions.ScaleDpi(100), Functions.ScaleDpi(40))
        End If
        Image = logo
    End Sub
End Class
