''' <summary>
''' Per-type AMF encoding strategies. Each writer class implements IPropertyBag and turns one .NET
''' value into calls on an AmfWriter. Each reader class implements IObjectResolver and produces a
''' value from an AmfReader. The writers whose HasValue returns True (Boolean, Double, Char,
''' Integer) make a single writer call with a converted value and emit no marker byte of their own.
''' Every class that writes a marker byte itself (9, 10 or 17) returns False. Three of the resolvers
''' return Nothing without reading from the AmfReader, so nothing after their marker is consumed.
''' </summary>
Friend NotInheritable Class ArrayAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return False
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        ' Marker byte 9 must come before the array body written by the next call; ObjectAmfWriter
        ' uses the same marker for lists.
        writer.asd(CByte(9))
        writer.asd(TryCast(value, System.Array))
    End Sub
End Class

Friend NotInheritable Class ObjectAmfReader
    Implements IObjectResolver

    Public Sub New()
    End Sub

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        ' All decoding is delegated to reader.ebi; this class only supplies the IObjectResolver
        ' shape.
        Return reader.ebi()
    End Function
End Class

Friend NotInheritable Class BooleanAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return True
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        writer.asf(CBool(value))
    End Sub
End Class

Friend NotInheritable Class NullAmfReader
    Implements IObjectResolver

    Public Sub New()
    End Sub

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return Nothing
    End Function
End Class

Friend NotInheritable Class ByteArrayAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return False
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        ' A raw Byte() is first wrapped in a ByteArray, so both input forms reach the same asd
        ' overload. Any other type fails both checks and writes nothing, not even a marker.
        If TypeOf value Is Byte() Then
            value = New Captvty.FluorineFx.AMF3.ByteArray(TryCast(value, Byte()))
        End If
        If TypeOf value Is Captvty.FluorineFx.AMF3.ByteArray Then
            writer.asd(TryCast(value, Captvty.FluorineFx.AMF3.ByteArray))
        End If
    End Sub
End Class

Friend NotInheritable Class UndefinedAmfReader
    Implements IObjectResolver

    Public Sub New()
    End Sub

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return Nothing
    End Function
End Class

Friend NotInheritable Class DoubleAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return True
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        Dim number As Double = System.Convert.ToDouble(value)
        writer.ase(number)
    End Sub
End Class

Friend NotInheritable Class CharAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return True
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        ' A Char is sent as a one-character string, so 'x'c becomes "x".
        writer.asi(New String(CChar(value), 1))
    End Sub
End Class

Friend NotInheritable Class UnsetAmfReader
    Implements IObjectResolver

    Public Sub New()
    End Sub

    Public Function Resolve(reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return Nothing
    End Function
End Class

Friend NotInheritable Class AvmPlusAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return False
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        ' Marker 17 comes before the value, which reaches asf uncast, unlike the CBool conversion
        ' in BooleanAmfWriter.
        writer.asd(CByte(17))
        writer.asf(value)
    End Sub
End Class

Friend NotInheritable Class IntegerAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return True
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        ' Convert.ToInt32 rounds fractions to the nearest even integer (2.5 gives 2, 3.5 gives 4)
        ' and throws OverflowException outside the Int32 range.
        Dim number As Integer = System.Convert.ToInt32(value)
        writer.ash(number)
    End Sub
End Class

Friend NotInheritable Class ObjectAmfWriter
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return False
    End Function

    ''' <summary>
    ''' Lists go out as arrays (marker 9) when writer.eca() is true, otherwise as objects (marker
    ''' 10) through ObjectListWrapper. Dictionaries and all other values go out as objects. An
    ''' Exception is also written as marker 10 followed by its object body.
    ''' </summary>
    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        ' IList is tested before IDictionary, so a type that implements both is written as a list.
        If TypeOf value Is System.Collections.IList Then
            If writer.eca() Then
                writer.asd(CByte(9))
                writer.asd(TryCast(value, System.Collections.IList))
            Else
                writer.asd(CByte(10))
                ' The wrapper makes asg write the list through the object path instead of the
                ' array path.
                Dim wrapper As Object = New ObjectListWrapper(TryCast(value, System.Collections.IList))
                writer.asg(wrapper)
            End If
        ElseIf TypeOf value Is System.Collections.IDictionary Then
            writer.asd(CByte(10))
            writer.asg(value)
        ElseIf TypeOf value Is System.Exception Then
            writer.asd(CByte(10))
            writer.asg(value)
        Else
            writer.asd(CByte(10))
            writer.asg(value)
        End If
    End Sub
End Class

Friend NotInheritable Class ArrayAmf0Writer
    Implements IPropertyBag

    Public Sub New()
    End Sub

    Public Function HasValue() As Boolean Implements IPropertyBag.HasValue
        Return False
    End Function

    Public Sub SetValue(writer As AmfWriter, value As Object) Implements IPropertyBag.SetValue
        ' No marker byte is written here. The extra AMF0 encoding argument selects a different asd
        ' overload from the one ArrayAmfWriter reaches after marker 9.
        writer.asd(Captvty.FluorineFx.ObjectEncoding.AMF0, TryCast(value, System.Array))
    End Sub
End Class
