''' <summary>
''' Base for types that apply themselves to ParseLimits; BitDistance counts the steps strictly
''' between first and second going forward on a 16-step cycle, e.g. (3,5) gives 1 and (14,1) gives
''' 2.
''' </summary>
Public MustInherit Class BitDistanceBase

    Public MustOverride Sub ApplyTo(ByVal limits As ParseLimits)

    Protected Sub New()
    End Sub

    Protected Shared Function BitDistance(ByVal first As Integer, ByVal second As Integer) As Integer
        Dim result As Integer
        If first < second Then
            result = second - first - 1
        ElseIf first > second Then
            result = 15 - first + second
        Else
            result = 0
        End If
        Return result
    End Function
End Class
