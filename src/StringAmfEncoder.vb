''' <summary>
''' Default String serializer
''' </summary>
''' <remarks>String is represented as an AMF string type.</remarks>
Friend NotInheritable Class StringAmfEncoder
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return True
    End Function

    ''' <summary>
    ''' Writes the AMF data to the output stream.
    ''' </summary>
    ''' <param name="writer"><see cref="AmfWriter">AmfWriter</see> stream.</param>
    ''' <param name="value">The value to write to AMF.</param>
    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        writer.asd(TryCast(value, String))
    End Sub
End Class
