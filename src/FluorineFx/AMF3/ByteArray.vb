Imports System.IO

Namespace FluorineFx.AMF3
    ''' <summary>
    ''' The AMF3 byte array: a block of bytes kept in a MemoryStream.
    ''' </summary>
    Public NotInheritable Class ByteArray
        Private ReadOnly data As MemoryStream

        Public Sub New(bytes As Byte())
            data = New MemoryStream(bytes)
        End Sub

        ''' <summary>
        ''' Returns the stream that holds the bytes itself, not a copy.
        ''' </summary>
        Public Function cgk() As MemoryStream
            Return data
        End Function
    End Class
End Namespace
