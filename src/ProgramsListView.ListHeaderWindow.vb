Partial Public NotInheritable Class ProgramsListView

    Partial Private NotInheritable Class ListHeaderWindow

        Private _headerHeight As Integer

        ''' <summary>
        ''' Keeps the header's height as its window reports it.
        ''' </summary>
        Private Sub SetHeaderSize(width As Integer, height As Integer)
            _headerHeight = height
        End Sub

        ''' <summary>
        ''' The height of the header, where the list's own area starts.
        ''' </summary>
        Public Function GetHeaderHeight() As Integer
            Return _headerHeight
        End Function
    End Class

End Class
