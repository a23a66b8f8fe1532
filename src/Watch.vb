Imports System.Threading

''' <summary>
''' Tells the program that the local proxy saw the player ask for the watched stream.
''' </summary>
Public NotInheritable Class Watch
    Private Shared ReadOnly _requested As New ManualResetEvent(False)

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Marks the watched stream as requested.
    ''' </summary>
    Public Shared Sub elq()
        _requested.Set()
    End Sub
End Class
