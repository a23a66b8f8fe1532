Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' The worker that runs one stream download of a DownloadListViewItem.
''' </summary>
Public NotInheritable Class DownloadWorker2
    Inherits BackgroundWorker

    Private ReadOnly _pauseEvent As New ManualResetEvent(False)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Set when the download is asked to stop, so anything waiting on it goes on.
    ''' </summary>
    Public Function GetPauseEvent() As ManualResetEvent
        Return _pauseEvent
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then _pauseEvent.Close()
        MyBase.Dispose(disposing)
    End Sub
End Class
