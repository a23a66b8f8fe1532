''' <summary>
''' Declares contracts only, with no implementation: a value sink that writes through an AmfWriter,
''' a reader of primitive, string and object values, a writer that records values and reports its
''' own state, and a resolver that builds an object from an AmfReader.
''' </summary>
Friend Interface IPropertyBag
    Function HasValue() As Boolean
    Sub SetValue(ByVal writer As AmfWriter, ByVal value As Object)
End Interface

''' <summary>
''' Unsigned parameter and return types such as UInteger are not CLS-compliant, so the attribute
''' marks this public interface as non-compliant.
''' </summary>
<CLSCompliant(False)>
Public Interface IBinaryReader
    Function ReadBoolean() As Boolean
    Function ReadByte() As Byte
    Sub ReadBytes(ByVal buffer As Byte(), ByVal offset As UInteger, ByVal count As UInteger)
    Function ReadDouble() As Double
    Function ReadFloat() As Single
    Function ReadInt() As Integer
    Function ReadObject() As Object
    Function ReadShort() As Short
    Function ReadUnsignedByte() As Byte
    Function ReadUnsignedInt() As UInteger
    Function ReadUnsignedShort() As UShort
    Function ReadUTF() As String
    ''' <summary>
    ''' Unlike ReadUTF, the caller supplies the byte length to read.
    ''' </summary>
    Function ReadUTFBytes(ByVal length As UInteger) As String
End Interface

Public Interface IStateWriter
    Sub WriteValue(ByVal value As Boolean)
    Sub WriteValue(ByVal value As Integer)
    Sub WriteReference(ByVal index As Integer)
    Sub WriteValue(ByVal name As String, ByVal start As Date?, ByVal current As Date)
    Function IsTypedObject() As Boolean
    Function IsArrayPending() As Boolean
    Function IsDirty() As Boolean
    Function IsClosed() As Boolean
End Interface

Friend Interface IObjectResolver
    Function Resolve(ByVal reader As AmfReader) As Object
End Interface
