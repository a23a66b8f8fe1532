Imports System.Text

''' <summary>
''' The main window's start and end: the settings read back, the placement kept.
''' </summary>
Partial Public Class Main

    ''' <summary>
    ''' Reads back what the Options dialog wrote, and sets up the lists.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles Me.Load
        AppConfig.DownloadPreference = CType(CInt(Val(ReadSetting("Settings", "DownloadMode"))), AppConfig.DownloadMode)
        AppConfig.IsMaintenanceMode = ReadSetting("Player", "EnableAdblock") = "1"
        AppConfig.IsOffline = ReadSetting("Settings", "DisableTaskbarFlashing") = "1"
        AppConfig.IsConnected = ReadSetting("Settings", "ClosedCaptions") = "1"
        AppConfig.PendingMessage = ReadSetting("Settings", "DownloadDir")
        ' The downloads folder is resolved as the Options dialog resolves it.
        Dim folder As String = If(IO.Path.IsPathRooted(AppConfig.PendingMessage), AppConfig.PendingMessage, IO.Path.Combine(Application.StartupPath, AppConfig.PendingMessage))
        AppConfig.AppVersion = RegularExpressions.Regex.Replace(folder, "[" & RegularExpressions.Regex.Escape(New String(IO.Path.GetInvalidPathChars()) & IO.Path.PathSeparator) & "]", String.Empty)
        AppConfig.IsPremium = ReadSetting("Settings", "ChannelFolders") = "1"
        AppConfig.IsRegistered = ReadSetting("Settings", "UseCustomFilenameFormat") = "1"
        AppConfig.LastMessage = ReadSetting("Settings", "CustomFilenameFormat")
        AppConfig.IsHidden = ReadSetting("Settings", "UseAscii") = "1"
        AppConfig.ConfigStore = CType(CInt(Val(ReadSetting("Settings", "AutoTranscode"))), ContainerFormatMapper.ContainerFormat)
        AppConfig.IsAutoUpdate = ReadSetting("Settings", "DoubleClickToWatch") = "1"

        ' The proxy's address goes before its mode: the mode On needs the proxy.
        Dim address As String = ReadSetting("Proxy", "Address")
        If Not String.IsNullOrEmpty(address) Then
            Try
                ' Written as host, separator, port (ProxySettings.GetProxyAddress).
                Dim parts As String() = address.Split({StringTable.aug(-352567664)}, StringSplitOptions.None)
                Dim proxy As New Net.WebProxy(parts(0), CInt(parts(1)))
                Dim userName As String = ReadSetting("Proxy", "UserName")
                If Not String.IsNullOrEmpty(userName) Then proxy.Credentials = New Net.NetworkCredential(userName, ReadSetting("Proxy", "Password"))
                ProxySettings.SetProxy(proxy)
            Catch ex As Exception When TypeOf ex Is UriFormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is IndexOutOfRangeException
            End Try
        End If
        Dim mode As ProxySettings.ProxyMode = CType(CInt(Val(ReadSetting("Proxy", "Mode"))), ProxySettings.ProxyMode)
        ProxySettings.SetProxyMode(If(mode = ProxySettings.ProxyMode.On AndAlso ProxySettings.GetProxy() Is Nothing, ProxySettings.ProxyMode.Off, mode))
        proxyLabel.Text = ProxySettings.GetProxyDisplayName()

        AppConfig.ApplicationLog.ClearPlayers()
        For i As Integer = 0 To 11
            Dim player As String = ReadSetting(StringTable.GetString(-352486568), CStr(i))
            If Not String.IsNullOrEmpty(player) Then AppConfig.ApplicationLog.AddPlayer(player)
        Next
        AppConfig.ApplicationLog.EnsureDefaultPlayers()

        For i As Integer = 0 To 99
            Dim url As String = ReadSetting("History", CStr(i))
            If String.IsNullOrEmpty(url) Then Exit For
            customUrlComboBox.Items.Add(url)
        Next

        customProvidersComboBox.Items.AddRange(StreamProviderSelector.Providers.Select(Function(provider) provider.ToString()).ToArray())
        programsListView.ListViewItemSorter = _columnSorter
        ' The programme list shows dates in the culture's short date and time.
        AppConfig.ProfilePath = "g"
        lblVersion.Text = Application.ProductVersion
        ' The watch button's right part opens the players' menu.
        watchButton.BarImage = ImageResources.edj()
        watchButton.ReadOnly = False
    End Sub

    ''' <summary>
    ''' The start-up work: the prerequisite check, the status tab's checks and the free disk
    ''' space. The prerequisites are Windows components, so their check runs on Windows.
    ''' </summary>
    Private Sub Main_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then PrerequisiteChecker.CheckPrerequisites()
        checkVersionWorker.RunWorkerAsync()
        ipLookupWorker.RunWorkerAsync()
        tcp1935CheckWorker.RunWorkerAsync()
        proxyCheckWorker.RunWorkerAsync()
        freeDiskSpaceTimer.Start()
    End Sub

    ''' <summary>
    ''' Keeps the window's placement, "state:left:top:width:height", where Main.New reads it back.
    ''' </summary>
    Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        AppConfig.SetIsClosing(True)
        Dim bounds As Rectangle = If(WindowState = FormWindowState.Normal, Me.Bounds, RestoreBounds)
        Dim state As FormWindowState = If(WindowState = FormWindowState.Minimized, FormWindowState.Normal, WindowState)
        AppConfig.LocalPath = String.Join(":", CInt(state), bounds.Left, bounds.Top, bounds.Width, bounds.Height)
        AppConfig.WindowBounds = bounds
        Functions.cgs(StringTable.aug(-352518836), StringTable.aug(-352518722), AppConfig.LocalPath, AppConfig.SettingsFilePath)
    End Sub

    ''' <summary>
    ''' The Options dialog; the proxy it chose shows in the status tab.
    ''' </summary>
    Private Sub optionsButton_Click(sender As Object, e As EventArgs) Handles optionsButton.Click
        Using dialog As New Options()
            dialog.ShowDialog(Me)
        End Using
        proxyLabel.Text = ProxySettings.GetProxyDisplayName()
    End Sub

    Private Shared Function ReadSetting(section As String, key As String) As String
        Dim buffer As New StringBuilder(1024)
        Functions.cgs(section, key, Nothing, buffer, buffer.Capacity, AppConfig.SettingsFilePath)
        Return buffer.ToString()
    End Function

End Class
