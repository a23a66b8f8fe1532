Imports System.ComponentModel
Imports System.Globalization

' Converts byte array wrappers to plain byte arrays
Public NotInheritable Class ByteArrayConverter
    Inherits TypeConverter
    ''' <summary>
    ''' Adds only Byte() as a target type; every other type is left to the base TypeConverter.
    ''' </summary>
    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
        If destinationType Is GetType(Byte()) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
        If destinationType Is GetType(Byte()) Then
            ' The value must be the AMF3 ByteArray type, otherwise DirectCast throws
            ' InvalidCastException. A Nothing value throws as soon as its member is called.
            Return DirectCast(value, Captvty.FluorineFx.AMF3.ByteArray).cgk().ToArray()
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function
End Class

''' <summary>
''' Wraps a list of objects.
''' </summary>
<CLSCompliantAttribute(False), TypeConverterAttribute(GetType(ObjectListConverter))> _
Public NotInheritable Class ObjectListWrapper
    Implements IList

    ''' <summary>
    ''' This can be Nothing after Deserialize reads a value that is not a list. Count and
    ''' ToObjectArray handle that case; every other member then throws NullReferenceException.
    ''' </summary>
    Private innerList As IList

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ObjectListWrapper"/> class.
    ''' </summary>
    Public Sub New()
        ' Starts as a List(Of Object), which lets ToObjectArray take its direct ToArray path.
        innerList = New List(Of Object)()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ObjectListWrapper"/> class.
    ''' </summary>
    ''' <param name="sourceList">The source list.</param>
    Public Sub New(ByVal sourceList As IList)
        ' Stores the given list itself rather than a copy, so edits through either reference are
        ' seen by both. A Nothing list is stored as is.
        innerList = sourceList
    End Sub

    ''' <summary>
    ''' Gets the number of elements actually contained in the list.
    ''' </summary>
    Public ReadOnly Property Count() As Integer Implements ICollection.Count
        Get
            If Me.innerList IsNot Nothing Then
                Return Me.innerList.Count
            End If
            ' With no inner list, Count reports 0 instead of throwing.
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Returns the live inner list, or Nothing, without copying it.
    ''' </summary>
    Public Function GetInnerList() As IList
        Return Me.innerList
    End Function

    ''' <summary>
    ''' Gets the items.
    ''' </summary>
    Public Function ToObjectArray() As Object()
        ' Returns Nothing rather than an empty array when there is no inner list.
        If Me.innerList IsNot Nothing Then
            If TypeOf Me.innerList Is List(Of Object) Then
                Return DirectCast(Me.innerList, List(Of Object)).ToArray()
            Else
                ' Declaring items(Count - 1) gives Count slots. An empty list gives items(-1),
                ' which is a zero-length array.
                Dim items(innerList.Count - 1) As Object
                For i As Integer = 0 To innerList.Count - 1
                    items(i) = innerList(i)
                Next
                Return items
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the list from the input.
    ''' </summary>
    ''' <param name="input">The input.</param>
    Public Sub Deserialize(ByVal input As IBinaryReader)
        ' Replaces any existing content. TryCast leaves innerList Nothing when the object read is
        ' not an IList.
        Me.innerList = TryCast(input.ReadObject(), IList)
    End Sub

    ''' <summary>
    ''' Gets a value indicating whether the <see cref="IList"/> is read-only.
    ''' </summary>
    Public ReadOnly Property IsReadOnly() As Boolean Implements IList.IsReadOnly
        Get
            ' This and the members below pass straight through to the inner list and follow its
            ' rules, including its exceptions.
            Return Me.innerList.IsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the element at the specified index.
    ''' </summary>
    Public Property Item(ByVal index As Integer) As Object Implements IList.Item
        Get
            Return Me.innerList(index)
        End Get
        Set(ByVal value As Object)
            Me.innerList(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Removes the element at the specified index.
    ''' </summary>
    ''' <param name="index">The zero-based index of the element to remove.</param>
    Public Sub RemoveAt(ByVal index As Integer) Implements IList.RemoveAt
        Me.innerList.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Inserts the item at the specified index.
    ''' </summary>
    ''' <param name="index">The index.</param>
    ''' <param name="value">The value.</param>
    Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
        Me.innerList.Insert(index, value)
    End Sub

    ''' <summary>
    '''  Removes the first occurrence of a specific object from the <see cref="ObjectListWrapper"/>.
    ''' </summary>
    ''' <param name="value">The value.</param>
    Public Sub Remove(ByVal value As Object) Implements IList.Remove
        Me.innerList.Remove(value)
    End Sub

    ''' <summary>
    ''' Determines whether the <see cref="ObjectListWrapper"></see> contains a specific value.  
    ''' </summary>
    ''' <param name="value">The value.</param>
    Public Function Contains(ByVal value As Object) As Boolean Implements IList.Contains
        Return Me.innerList.Contains(value)
    End Function

    ''' <summary>
    ''' Removes all items from the <see cref="ObjectListWrapper"></see>.
    ''' </summary>
    Public Sub Clear() Implements IList.Clear
        Me.innerList.Clear()
    End Sub

    ''' <summary>
    ''' Determines the index of a specific item in the <see cref="ObjectListWrapper"></see>.  
    ''' </summary>
    ''' <param name="value">The value.</param>
    Public Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
        Return Me.innerList.IndexOf(value)
    End Function

    ''' <summary>
    ''' Adds an item to the <see cref="ObjectListWrapper"></see>.
    ''' </summary>
    ''' <param name="value">The value.</param>
    Public Function Add(ByVal value As Object) As Integer Implements IList.Add
        Return Me.innerList.Add(value)
    End Function

    ''' <summary>
    ''' Gets a value indicating whether the <see cref="IList"/> has a fixed size.
    ''' </summary>
    Public ReadOnly Property IsFixedSize() As Boolean Implements IList.IsFixedSize
        Get
            Return Me.innerList.IsFixedSize
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether access to the <see cref="ObjectListWrapper"></see> is synchronized (thread safe).  
    ''' </summary>
    Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
        Get
            Return Me.innerList.IsSynchronized
        End Get
    End Property

    ''' <summary>
    ''' Copies the <see cref="ObjectListWrapper"></see> elements to a one-dimensional <see cref="System.Array"></see> instance at the specified index.
    ''' </summary>
    ''' <param name="array">The array.</param>
    ''' <param name="index">The index.</param>
    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        Me.innerList.CopyTo(array, index)
    End Sub

    ''' <summary>
    ''' Gets an object that can be used to synchronize access to the <see cref="ObjectListWrapper"></see>.  
    ''' </summary>
    Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
        Get
            Return Me.innerList.SyncRoot
        End Get
    End Property

    '''<summary>
    ''' Returns an enumerator that iterates through a collection.
    '''</summary>
    '''<returns>
    '''An <see cref="IEnumerator"></see> that can be used to iterate through the collection.
    '''</returns>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumeration follows the inner list's own enumerator, including how it behaves if the
        ' list changes during iteration.
        Return Me.innerList.GetEnumerator()
    End Function

End Class

' Converts object list wrappers to arrays and collections
Public NotInheritable Class ObjectListConverter
    Inherits ArrayConverter
    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
        ' A Nothing destination throws before any other check, unlike the base converter path.
        If destinationType Is Nothing Then
            Throw New ArgumentNullException(StringTable.aug(-352575851))
        End If

        ' Accepts the wrapper type, any array, ArrayList, IList, or any type implementing one of
        ' the two interfaces looked up by name. Name lookup is case-sensitive because the second
        ' argument is False.
        If destinationType Is GetType(ObjectListWrapper) Then
            Return True
        Else
            If destinationType.IsArray Then
                Return True
            Else
                If destinationType Is GetType(ArrayList) Then
                    Return True
                ElseIf destinationType Is GetType(IList) Then
                    Return True
                ElseIf destinationType.GetInterface(StringTable.aug(-352575857), False) IsNot Nothing Then
                    Return True
                ElseIf destinationType.GetInterface(StringTable.aug(-352575762), False) IsNot Nothing Then
                    Return True
                Else
                    ' Every other target type is left to ArrayConverter.
                    Return MyBase.CanConvertTo(context, destinationType)
                End If
            End If
        End If
    End Function
End Class
