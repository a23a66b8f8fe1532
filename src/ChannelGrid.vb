''' <summary>
''' The recordings tab's table of recordings.
''' </summary>
Public Class ChannelGrid
    Inherits TableLayoutPanel
End Class
