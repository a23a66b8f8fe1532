''' <summary>
''' One body of an AMF packet: the target and response names and the value it carries.
''' </summary>
Friend NotInheritable Class AmfBody
    Friend ReadOnly Target As String
    Friend ReadOnly Response As String
    Private ReadOnly content As Object

    Public Sub New(target As String, response As String, content As Object)
        Me.Target = target
        Me.Response = response
        Me.content = content
    End Sub

    ''' <summary>
    ''' The value the body carries.
    ''' </summary>
    Public Function GetContent() As Object
        Return content
    End Function
End Class
