''' <summary>
''' Resolvers that each hand one read to a member of the AmfReader they are given and return the
''' result as an Object. DoubleReader returns ReadDouble boxed, while NullReader reads nothing from
''' the reader and returns Nothing. None of these classes keeps state between calls, so one instance
''' can serve any number of readers.
''' </summary>
Friend NotInheritable Class ValueReader
    Implements IObjectResolver

    Public Function Resolve(ByVal p_reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return p_reader.ebb()
    End Function
End Class

Friend NotInheritable Class NullReader
    Implements IObjectResolver

    Public Function Resolve(ByVal p_reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return Nothing
    End Function
End Class

Friend NotInheritable Class DoubleReader
    Implements IObjectResolver

    Public Function Resolve(ByVal p_reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return p_reader.ReadDouble()
    End Function
End Class

Friend NotInheritable Class ExtendedValueReader
    Implements IObjectResolver

    Public Function Resolve(ByVal p_reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return p_reader.ebj()
    End Function
End Class

Friend NotInheritable Class ArrayValueReader
    Implements IObjectResolver

    Public Function Resolve(ByVal p_reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return p_reader.arj()
    End Function
End Class

Friend NotInheritable Class ReferenceValueReader
    Implements IObjectResolver

    Public Function Resolve(ByVal p_reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return p_reader.ebh()
    End Function
End Class

Friend NotInheritable Class ChannelValueReader
    Implements IObjectResolver

    Public Function Resolve(ByVal p_reader As AmfReader) As Object Implements IObjectResolver.Resolve
        Return p_reader.ebc()
    End Function
End Class
