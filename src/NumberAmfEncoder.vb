''' <summary>
''' Default Double serializer
''' </summary>
''' <remarks>Double is represented as an AMF number type.</remarks>
Friend NotInheritable Class NumberAmfEncoder
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return True
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        writer.asd(CByte(0))
        Dim number As Double = Convert.ToDouble(value)
        writer.asd(number)
    End Sub
End Class
