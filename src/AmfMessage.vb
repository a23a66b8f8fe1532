''' <summary>
''' An AMF packet. Version 3 sends its bodies in AMF3, any other version in AMF0. Headers are read
''' past and not kept.
''' </summary>
Friend NotInheritable Class AmfMessage
    Friend ReadOnly Version As UShort
    Friend ReadOnly Bodies As New List(Of AmfBody)

    Public Sub New(version As UShort)
        Me.Version = version
    End Sub

    ''' <summary>
    ''' Adds a body.
    ''' </summary>
    Public Sub AddBody(body As AmfBody)
        Bodies.Add(body)
    End Sub

    ''' <summary>
    ''' Gets the body at index.
    ''' </summary>
    Public Function GetBody(index As Integer) As AmfBody
        Return Bodies(index)
    End Function
End Class
