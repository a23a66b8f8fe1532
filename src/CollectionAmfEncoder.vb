''' <summary>
''' Default Object serializer
''' </summary>
Friend NotInheritable Class CollectionAmfEncoder
    Implements IPropertyBag

    ''' <summary>
    ''' Initializes a new instance of the <see cref="CollectionAmfEncoder"></see> class.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return False
    End Function

    ''' <summary>
    ''' Writes the AMF data to the output stream.
    ''' </summary>
    ''' <param name="writer"><see cref="AmfWriter">AmfWriter</see> stream.</param>
    ''' <param name="value">The value to write to AMF.</param>
    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        If TypeOf value Is IList Then
            Dim list As IList = TryCast(value, IList)
            Dim items(list.Count - 1) As Object
            list.CopyTo(items, 0)
            writer.asd(Captvty.FluorineFx.ObjectEncoding.AMF0, CType(items, Array))
            Exit Sub
        End If

        If TypeOf value Is IDictionary Then
            writer.asd(Captvty.FluorineFx.ObjectEncoding.AMF0, TryCast(value, IDictionary))
        End If
    End Sub
End Class
