' Declares, inside the partial Main form class, the delegate signatures and the ImageSource
' structure that let methods and image details be passed around as typed values.
Partial Public Class Main
    Inherits Form

    Public Delegate Sub ControlAction(ByVal ctl As Control)

    Public Delegate Sub ChannelProgressHandler(ByVal id As Long, ByVal value As Integer)

    Public Delegate Sub ChannelHandler(ByVal id As Long)

    Public Delegate Sub ItemStatusHandler(ByVal id As Long, ByVal info As DownloadListViewItem.StreamInfo)

    Public Delegate Sub DownloadListItemRemovedHandler(ByVal item As DownloadListViewItem)

    Public Delegate Sub ItemSelectedHandler()

    ''' <summary>
    ''' ProgressHandler returns a Short rather than nothing, so any target must produce a value for
    ''' each text it receives.
    ''' </summary>
    Public Delegate Function ProgressHandler(ByVal text As String) As Short

    Public Delegate Sub ErrorHandler(ByVal item As ChannelListItem, ByVal message As String)

    Public Delegate Sub ConnectionHandler(ByVal index As Integer, ByVal item As ChannelListItem)

    Public Delegate Function MessageBoxFunc(ByVal text As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult

    Public Delegate Function CloseHandler(ByVal title As String, ByVal text As String, ByVal process As DumpProcess) As Form

    ''' <summary>
    ''' A target gets the whole ImageSource list at once, so it can read any entry's fields while
    ''' building the returned string.
    ''' </summary>
    Public Delegate Function NameBuilder(ByVal name As String, ByVal value As Date, ByVal sources As List(Of ImageSource), ByVal item As ChannelListItem, ByVal flag As Boolean) As String

    ''' <summary>
    ''' Being a Structure, ImageSource is copied on assignment, so changing a copy leaves the
    ''' original's four strings unchanged.
    ''' </summary>
    Public Structure ImageSource
        Public Name As String
        Public Description As String
        Public Path As String
        Public Source As String
    End Structure

    Public Delegate Sub Callback()

    ''' <summary>
    ''' Unlike the Long ids above, the channel here is a UInt32, so negative values cannot be passed
    ''' and a Long must be converted first.
    ''' </summary>
    Public Delegate Sub downloadListAddOrAttachItemDelegate(intChannel As UInt32, strTitle As String, intPID As Integer, strOutputFilename As String, intDownloadStatus As DownloadListViewItem.DownloadState, plvi As ChannelListItem)
End Class
