''' <summary>
''' Extends BackgroundWorker with get/set pairs that hold the inputs of one run: a download request,
''' a chunk index, input text with its encoding and compression flag, header, footer and separator
''' strings, and a list of entries. Each pair reads and writes its private field directly, with no
''' validation or change notification. The constructor guarantees only that the entries list exists;
''' the other reference fields start as Nothing.
''' </summary>
Public NotInheritable Class MessageReader
    Inherits ComponentModel.BackgroundWorker

#Region " Properties "

    Private request As DownloadWorker

    Public Function GetRequest() As DownloadWorker
        Return request
    End Function

    Public Sub SetRequest(value As DownloadWorker)
        request = value
    End Sub

    ''' <summary>
    ''' UInt32, so the index can't be negative; it is 0 until set.
    ''' </summary>
    Private chunkIndex As UInt32

    Public Function GetChunkIndex() As UInt32
        Return chunkIndex
    End Function

    Public Sub SetChunkIndex(value As UInt32)
        chunkIndex = value
    End Sub

    Private inputText As String

    Public Function GetInputText() As String
        Return inputText
    End Function

    Public Sub SetInputText(value As String)
        inputText = value
    End Sub

    Private textEncoding As Text.Encoding

    Public Function GetTextEncoding() As Text.Encoding
        Return textEncoding
    End Function

    Public Sub SetTextEncoding(value As Text.Encoding)
        textEncoding = value
    End Sub

    Private isCompressed As Boolean

    Public Function GetIsCompressed() As Boolean
        Return isCompressed
    End Function

    Public Sub SetIsCompressed(value As Boolean)
        isCompressed = value
    End Sub

    Private header As String

    Public Function GetHeader() As String
        Return header
    End Function

    Public Sub SetHeader(value As String)
        header = value
    End Sub

    Private footer As String

    Public Function GetFooter() As String
        Return footer
    End Function

    Public Sub SetFooter(value As String)
        footer = value
    End Sub

    Private separator As String

    Public Function GetSeparator() As String
        Return separator
    End Function

    Public Sub SetSeparator(value As String)
        separator = value
    End Sub

    ''' <summary>
    ''' Created in the constructor, so it is Nothing only if SetEntries(Nothing) is called.
    ''' </summary>
    Private entries As List(Of ChannelListItem)

    Public Function GetEntries() As List(Of ChannelListItem)
        Return entries
    End Function

    ''' <summary>
    ''' Stores the caller's list reference, so later changes the caller makes to that list show
    ''' through GetEntries.
    ''' </summary>
    Public Sub SetEntries(value As List(Of ChannelListItem))
        entries = value
    End Sub

#End Region

    ''' <summary>
    ''' Explicitly sets encoding and header to Nothing and compression to False; request, input
    ''' text, footer and separator keep their default of Nothing, and the chunk index stays 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.SetTextEncoding(Nothing)
        Me.SetIsCompressed(False)
        Me.SetHeader(Nothing)
        Me.SetEntries(New List(Of ChannelListItem))
    End Sub
End Class
