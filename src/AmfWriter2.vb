Imports System.IO

''' <summary>
''' AmfWriter under the names the stream providers use.
''' </summary>
Friend NotInheritable Class AmfWriter2
    Inherits AmfWriter

    Public Sub New(output As Stream)
        MyBase.New(output)
    End Sub

    Public Sub asj(message As AmfMessage)
        WriteMessage(message)
    End Sub
End Class
