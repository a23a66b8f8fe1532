''' <summary>
''' Default DBNull serializer
''' </summary>
''' <remarks>DBNull is represented as an AMF null type.</remarks>
Friend NotInheritable Class NullAmfEncoder
    Implements IPropertyBag

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NullAmfEncoder"></see> class.
    ''' </summary>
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
        writer.ase()
    End Sub
End Class
