''' <summary>
''' Bounds that a frame parse keeps to.
''' </summary>
Public NotInheritable Class ParseLimits
    Private Shared _dataLength As Integer = Integer.MaxValue

    ''' <summary>
    ''' The position that no frame field may pass.
    ''' </summary>
    Public Shared Function dxy() As Integer
        Return _dataLength
    End Function
End Class
