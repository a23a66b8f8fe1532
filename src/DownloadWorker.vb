Imports System.Threading

''' <summary>
''' The worker that lists a channel's programmes, or loads a channel's categories: which channel
''' and category it works on, and what it has done so far. Its members carry the names each part
''' of the program uses for them.
''' </summary>
Public Class DownloadWorker
    Inherits System.ComponentModel.BackgroundWorker

    Public ChannelId As UInteger
    Public SubIndex As UInteger
    Public BaseUrl As String
    Public ItemCount As UInteger
    Public CompletedCount As UInteger
    Public TotalItems As UInteger
    Public PageCount As UInteger
    Public BatchCount As UInteger
    ''' <summary>
    ''' Set once the listing is tried again after an empty result.
    ''' </summary>
    Public UseProxy As Boolean
    ''' <summary>
    ''' Ends a wait of the worker: the end of a batch of pages, or a cancellation.
    ''' </summary>
    Public ReadOnly BatchDone As New ManualResetEvent(False)
    ''' <summary>
    ''' The busy state a listing or a loader set last; the worker made after it ends it.
    ''' </summary>
    Friend Shared BusyStatus As Main.StatusProvider
    Private Shared _newest As DownloadWorker
    Private ReadOnly _busyStatus As Main.StatusProvider = BusyStatus

    Public Sub New()
        _newest = Me
    End Sub

    ''' <summary>
    ''' After its handlers, the newest worker ends the busy state; a late one that a newer worker
    ''' replaced leaves it.
    ''' </summary>
    Protected Overrides Sub OnRunWorkerCompleted(e As System.ComponentModel.RunWorkerCompletedEventArgs)
        MyBase.OnRunWorkerCompleted(e)
        If _newest Is Me AndAlso _busyStatus IsNot Nothing Then _busyStatus.SetBusy(False)
    End Sub

    Friend Sub SetChannel(value As AppData.Channel)
        ChannelId = CUInt(value)
    End Sub

    Public Function GetChannelNumber() As UInteger
        Return ChannelId
    End Function

    Public Sub SetChannelNumber(value As UInteger)
        ChannelId = value
    End Sub

    Public Function GetStartPage() As UInteger
        Return SubIndex
    End Function

    Public Sub SetStartPage(value As UInteger)
        SubIndex = value
    End Sub

    Public Function ResumeEvent() As ManualResetEvent
        Return BatchDone
    End Function

    Public Function GetCancelEvent() As ManualResetEvent
        Return BatchDone
    End Function

    Public Function IsHandled() As Boolean
        Return UseProxy
    End Function

    Public Sub SetAuthorized(value As Boolean)
        UseProxy = value
    End Sub
End Class
