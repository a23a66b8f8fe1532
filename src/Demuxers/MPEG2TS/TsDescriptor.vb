' Base class for transport stream descriptors. The constructor reads the tag byte and the length
' byte, which leaves _position at the start of the body.
Imports System.Runtime.CompilerServices
Imports System.Threading

Namespace Demuxers.MPEG2TS
    Public MustInherit Class TsDescriptor
        ' Position in the data
        Protected _position As Integer

        ''' <summary>
        ''' Holds the body length only. GetLength adds 2 for the tag and length bytes, and SetLength
        ''' takes a total, so SetLength(7) stores 5.
        ''' </summary>
        Protected _length As Integer

        Private _tag As DescriptorTag

        Protected Sub New(data As Byte(), start As Integer)
            _position = start

            SetTag(CType(data(Interlocked.Increment(_position) - 1), DescriptorTag))
            _length = data(Interlocked.Increment(_position) - 1)
        End Sub

        Public Function GetTag() As DescriptorTag
            Return _tag
        End Function

        Public Sub SetTag(value As DescriptorTag)
            _tag = value
        End Sub

        Public Overridable Function GetLength() As Integer
            Return 2 + _length
        End Function

        Protected Overridable Sub SetLength(len As Integer)
            _length = len - 2
        End Sub
    End Class
End Namespace
