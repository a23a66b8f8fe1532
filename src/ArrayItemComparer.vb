''' <summary>
''' Orders renditions by the member their caller shows divided by 1024 (the rate), highest first,
''' as the other providers order their streams.
''' </summary>
Friend NotInheritable Class ArrayItemComparer
    Implements IComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Return CDbl(y(TextResources.aug(-352511750))).CompareTo(CDbl(x(TextResources.aug(-352511750))))
    End Function
End Class
