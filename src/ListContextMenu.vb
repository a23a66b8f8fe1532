''' <summary>
''' The menu of players to watch the selected programme with.
''' </summary>
Public Class ListContextMenu
    Inherits ContextMenu

    ''' <summary>
    ''' Fills the menu with one item per available player, the first one as default.
    ''' </summary>
    Public Sub anf(owner As Control)
        MenuItems.Clear()
        Dim players As List(Of Player) = AppConfig.ApplicationLog.FindPlayers(False)
        For index As Integer = 0 To players.Count - 1
            Dim playerIndex As Integer = AppConfig.ApplicationLog.FindPlayers(True).IndexOf(players(index))
            Dim item As New MenuItem(players(index).GetDescription(True), Sub() ang(playerIndex, True))
            item.DefaultItem = index = 0
            MenuItems.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Watches the selected programme with the player at this index of the player list.
    ''' </summary>
    Public Sub ang(playerIndex As Integer, userRequested As Boolean)
        AppHost.Current().MainForm().WatchWith(playerIndex, userRequested)
    End Sub
End Class

''' <summary>
''' The players menu under the name the programme list uses.
''' </summary>
Public Class InfoPanelProvider
    Inherits ListContextMenu
End Class
