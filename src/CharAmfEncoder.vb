''' <summary>
''' Default Char serializer
''' </summary>
''' <remarks>Char is represented as an AMF string of length 1.</remarks>
Friend NotInheritable Class CharAmfEncoder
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
        writer.asd(CByte(2))
        writer.ase(New String(CChar(value), 1))
    End Sub
End Class
