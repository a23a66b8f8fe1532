Imports System.IO

''' <summary>
''' AmfReader under the names the stream providers use.
''' </summary>
Friend NotInheritable Class AmfReader2
    Inherits AmfReader

    Public Sub New(input As Stream)
        MyBase.New(input)
    End Sub

    Public Function arl() As AmfMessage
        Return ReadMessage()
    End Function
End Class
