Public NotInheritable Class ComponentEntry
    Private m_name As String
    Private m_category As String
    Private m_extension As String
    Private m_version As String

    ''' <summary>
    ''' All four fields are set to String.Empty, so Equals and GetHashCode can run on Empty without
    ''' a null reference.
    ''' </summary>
    Public Shared ReadOnly Empty As ComponentEntry = New ComponentEntry With {.Category = String.Empty, .Version = String.Empty, .Name = String.Empty, .Extension = String.Empty}
    Private Shared s_entries As List(Of ComponentEntry) = Nothing

    Public Property Name As String
        Get
            Return m_name
        End Get
        Set(value As String)
            m_name = value
        End Set
    End Property

    Public Property Category As String
        Get
            Return m_category
        End Get
        Set(value As String)
            m_category = value
        End Set
    End Property

    Public Property Extension As String
        Get
            Return m_extension
        End Get
        Set(value As String)
            m_extension = value
        End Set
    End Property

    Public Property Version As String
        Get
            Return m_version
        End Get
        Set(value As String)
            m_version = value
        End Set
    End Property

    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is ComponentEntry Then
            Dim other As ComponentEntry = TryCast(obj, ComponentEntry)
            ' Name is ignored. Category ignores case and Version must match exactly. Extension
            ' only has to end with the other's extension, so the test is one-way: ".tar.gz" equals
            ' an entry with ".gz", but not the reverse. Any property left as Nothing throws.
            Return Category.Equals(other.Category, StringComparison.OrdinalIgnoreCase) AndAlso Extension.EndsWith(other.Extension, StringComparison.OrdinalIgnoreCase) AndAlso Version.Equals(other.Version, StringComparison.Ordinal)
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Uses Category (ignoring case) and Version from Equals; Extension and Name do not affect
        ' the hash, because Extension only has to end with the other's extension.
        Return StringComparer.OrdinalIgnoreCase.GetHashCode(Category) Xor Version.GetHashCode()
    End Function

    ''' <summary>
    ''' Loads the list of component entries once and returns it.
    ''' </summary>
    Public Shared Function LoadEntries() As List(Of ComponentEntry)
        ' Loads only once. After a failure, the error is traced, an empty list is returned and
        ' loading is tried again on the next call. An element missing a child fails the whole load.
        If s_entries Is Nothing Then
            s_entries = New List(Of ComponentEntry)()
            Try
                Dim root As XElement = XElement.Load(StringTable.aug(-352579997))
                For Each element As XElement In root.Elements(StringTable.aug(-352580009))
                    s_entries.Add(New ComponentEntry With {.Name = element.Element(StringTable.aug(-352580029)).Value, .Category = element.Element(StringTable.aug(-352579917)).Value, .Extension = element.Element(StringTable.aug(-352579907)).Value, .Version = element.Element(StringTable.aug(-352579924)).Value})
                Next
            Catch ex As Exception
                s_entries = Nothing
                System.Diagnostics.Trace.TraceError(ex.ToString())
                Return New List(Of ComponentEntry)()
            End Try
        End If
        ' Every call returns the same shared list, so a change made by one caller is seen by all.
        Return s_entries
    End Function
End Class
