Imports System.Runtime.CompilerServices

Namespace StreamProviders
    Friend Module SequenceExtensions
        ''' <summary>
        ''' True when the sequence exists and holds at least one element.
        ''' </summary>
        <Extension>
        Public Function IsFilled(Of T)(items As IEnumerable(Of T)) As Boolean
            Return items IsNot Nothing AndAlso items.Any()
        End Function
    End Module
End Namespace
