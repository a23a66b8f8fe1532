Imports System.ComponentModel

''' <summary>
''' The worker that handles one download or watch request of the programme list.
''' </summary>
Public NotInheritable Class DownloadRowControl
    Inherits BackgroundWorker

    Private _autoDub As Boolean
    Private _externalCustom As Integer

    ''' <param name="playerIndex">The player of AppConfig.ApplicationLog that shows the stream.</param>
    Public Sub New(Optional ByVal playerIndex As Integer = 0)
        MyBase.New()
        _externalCustom = playerIndex
    End Sub

    Public Function GetAutoDub() As Boolean
        Return _autoDub
    End Function

    Public Sub SetAutoDub(ByVal value As Boolean)
        _autoDub = value
    End Sub

    Public Function GetExternalCustom() As Integer
        Return _externalCustom
    End Function
End Class
