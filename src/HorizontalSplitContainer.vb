''' <summary>
''' The splitter that holds the channel buttons above the programme pane.
''' </summary>
Public Class HorizontalSplitContainer
    Inherits SplitContainer
End Class
