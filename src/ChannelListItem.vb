''' <summary>
''' A list view row that carries channel metadata in plain backing fields, with no validation or
''' change notification; only the inherited Text drives what the list displays. The parameterless
''' constructor leaves every field at its default: Level2 at -1, Visible2 True, Created2 at
''' Date.MinValue, strings Nothing, flags False. The Friend constructor stores p_name in both
''' Source2 and Text, so the two start equal but are not kept in sync later. It also puts the
''' numeric value of p_channel into Length2. HasParent is computed from Parent2 on each read, so it
''' changes as soon as Parent2 is set or cleared.
''' </summary>
Public NotInheritable Class ChannelListItem
    Inherits ListViewItem

#Region "Instance methods & subs"
#Region "Properties"
    Private _flagged As Boolean
    Public Property Flagged2() As Boolean
        Get
            Return _flagged
        End Get
        Set(ByVal value As Boolean)
            _flagged = value
        End Set
    End Property

    Private _created As Date = DateTime.MinValue
    Public Property Created2() As Date
        Get
            Return _created
        End Get
        Set(ByVal value As Date)
            _created = value
        End Set
    End Property

    Private _pinned As Boolean
    Public Property Pinned2() As Boolean
        Get
            Return _pinned
        End Get
        Set(ByVal value As Boolean)
            _pinned = value
        End Set
    End Property

    Private _visible As Boolean = True
    Public Property Visible2() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Private _length As UInteger
    Public Property Length2() As UInteger
        Get
            Return _length
        End Get
        Set(ByVal value As UInteger)
            _length = value
        End Set
    End Property

    Private _source As String
    Public Property Source2() As String
        Get
            Return _source
        End Get
        Set(ByVal value As String)
            _source = value
        End Set
    End Property

    Private _target As String = Nothing
    Public Property Target2() As String
        Get
            Return _target
        End Get
        Set(ByVal value As String)
            _target = value
        End Set
    End Property

    Private _duration As TimeSpan
    Public Property Duration2() As TimeSpan
        Get
            Return _duration
        End Get
        Set(ByVal value As TimeSpan)
            _duration = value
        End Set
    End Property

    Private _description As String
    Public Property Description2() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    Private _genre As String
    Public Property Genre2() As String
        Get
            Return _genre
        End Get
        Set(ByVal value As String)
            _genre = value
        End Set
    End Property

    Private _owner As String
    Public Property Owner2() As String
        Get
            Return _owner
        End Get
        Set(ByVal value As String)
            _owner = value
        End Set
    End Property

    Private _url As String = Nothing
    Public Property Url2() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
        End Set
    End Property

    Private _comment As String
    Public Property Comment2() As String
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
        End Set
    End Property

    Private _rank As UInteger
    Public Property Rank2() As UInteger
        Get
            Return _rank
        End Get
        Set(ByVal value As UInteger)
            _rank = value
        End Set
    End Property

    Private _parent As ChannelListItem = Nothing
    Public Property Parent2() As ChannelListItem
        Get
            Return _parent
        End Get
        Set(ByVal value As ChannelListItem)
            _parent = value
        End Set
    End Property

    Public ReadOnly Property HasParent() As Boolean
        Get
            Return Parent2 IsNot Nothing
        End Get
    End Property

    Private _level As Integer = -1
    Public Property Level2() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    Private _hidden As Boolean
    Public Property Hidden2() As Boolean
        Get
            Return _hidden
        End Get
        Set(ByVal value As Boolean)
            _hidden = value
        End Set
    End Property

    Private _locked As Boolean
    Public Property Locked2() As Boolean
        Get
            Return _locked
        End Get
        Set(ByVal value As Boolean)
            _locked = value
        End Set
    End Property

    Private _title As String = Nothing
    Public Property Title2() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Private _subtitle As String = Nothing
    Public Property Subtitle2() As String
        Get
            Return _subtitle
        End Get
        Set(ByVal value As String)
            _subtitle = value
        End Set
    End Property

    Private _notes As String = Nothing
    Public Property Notes2() As String
        Get
            Return _notes
        End Get
        Set(ByVal value As String)
            _notes = value
        End Set
    End Property

    Private _expanded As Boolean
    Public Property Expanded2() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal value As Boolean)
            _expanded = value
        End Set
    End Property

    Private _identifier As String
    Public Property Identifier2() As String
        Get
            Return _identifier
        End Get
        Set(ByVal value As String)
            _identifier = value
        End Set
    End Property

    Private _label As String
    Public Property Label2() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property

    Private _reference As String
    Public Property Reference2() As String
        Get
            Return _reference
        End Get
        Set(ByVal value As String)
            _reference = value
        End Set
    End Property

    Private _archived As Boolean
    Public Property Archived2() As Boolean
        Get
            Return _archived
        End Get
        Set(ByVal value As Boolean)
            _archived = value
        End Set
    End Property

    Private _extra As String
    Public Property Extra2() As String
        Get
            Return _extra
        End Get
        Set(ByVal value As String)
            _extra = value
        End Set
    End Property
#End Region

#Region "Methods"
#Region "Constructors"
    Public Sub New()
    End Sub
    Friend Sub New(ByVal p_channel As AppData.Channel, ByVal p_name As String, ByVal p_genre As String, ByVal p_title As String, ByVal p_identifier As String, ByVal p_url As String)
        Length2 = CUInt(p_channel)
        Source2 = p_name
        Text = p_name
        Genre2 = p_genre
        Title2 = p_title
        Identifier2 = p_identifier
        Url2 = p_url
    End Sub
#End Region

#End Region
#End Region

End Class
