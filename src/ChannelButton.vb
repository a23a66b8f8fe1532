''' <summary>
''' A channel of the main window's channel panel, with what the TV guide and the recordings need
''' to know of it.
''' </summary>
Public Class ChannelButton
    Inherits Button

    Friend Property Channel As AppData.Channel

    ''' <summary>
    ''' The channel's ids in the TV guide's service, separated by ";"; empty for a channel the
    ''' guide does not list.
    ''' </summary>
    Public Property TVDBID As String
    Public Property GuideSource As ProgramGuidePanel.GuideSource
    Public Property ShowsStartWarning As Boolean
    Public Property ShowsErrorWarning As Boolean
    ''' <summary>
    ''' The channel comes in a package and is recorded from it.
    ''' </summary>
    Public Property IsPacket As Boolean
    ''' <summary>
    ''' One provider entry serves all the channel's guide columns.
    ''' </summary>
    Public Property ApplyAllEntry As Boolean
    Public Property DefaultTimerMode As Boolean
    ''' <summary>
    ''' The live stream providers, "name,address" entries separated by ";".
    ''' </summary>
    Public Property Provider As String = String.Empty
    Public Property CustomCmdSettingsEnabled As Boolean
    Public Property IsDirectStream As Boolean
    Public Property DirectProvider As String = String.Empty
    Public Property ProviderTarget As String

    ''' <summary>
    ''' The main window selects the channel before the channel's own loader runs.
    ''' </summary>
    Protected Overrides Sub OnClick(e As EventArgs)
        Dim window As Main = TryCast(FindForm(), Main)
        If window IsNot Nothing Then window.SelectChannel(Me)
        MyBase.OnClick(e)
    End Sub

    Public Function buq() As UInteger
        Return CUInt(Channel)
    End Function

    Public ReadOnly Property ChannelId As UInteger
        Get
            Return CUInt(Channel)
        End Get
    End Property

    Friend Function GetChannel() As AppData.Channel
        Return Channel
    End Function

    Public Function ChannelIdList() As String
        Return TVDBID
    End Function

    Public Function IdString() As String
        Return TVDBID
    End Function

    Public Function GetSource() As ProgramGuidePanel.GuideSource
        Return GuideSource
    End Function
End Class
