''' <summary>
''' The status tab's grid of checks and their results.
''' </summary>
Public Class GridDataSource
    Inherits DataGridView
End Class
