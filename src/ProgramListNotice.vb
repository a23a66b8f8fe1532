''' <summary>
''' The notice shown over the programme list.
''' </summary>
Public Class ProgramListNotice
    Inherits Label
End Class
