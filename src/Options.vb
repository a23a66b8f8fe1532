' A settings dialog that loads stored options from AppConfig and ProxySettings into its controls
' and writes them back only when OK is pressed. OK first checks the custom filename format. It
' then copies each control into AppConfig and writes it to the settings file through
' Functions.WriteRegistryValue, passing Nothing for the default or unchecked state. The proxy
' settings follow, and the player list is saved last. The downloadDir field is recomputed by
' UpdateDownloadDir whenever the folder text, the folder checkbox or the Browse dialog changes it,
' and OK reads it. CreateProxyFromUserOptions is shared by OK and the proxy test.
Partial Public Class Options

#Region "Variables"
  ''' <summary>
  ''' Absolute download folder with invalid path characters and the path-list separator removed, as
  ''' computed by UpdateDownloadDir. It stays Nothing until a change event or Browse sets it, and OK
  ''' then keeps the existing AppConfig.AppVersion.
  ''' </summary>
  Private downloadDir As String
  ''' <summary>
  ''' Set only on OK in HTTP proxy mode, from CreateProxyFromUserOptions, and then handed to
  ''' ProxySettings.SetProxy.
  ''' </summary>
  Private httpProxy As Net.WebProxy
  Private selectedProxyMode As ProxySettings.ProxyMode
#End Region

#Region "Constructor"
  Public Sub New()

    ' Set before InitializeComponent, so the controls created there inherit the message-box font
    ' through the ambient Font property.
    Me.Font = SystemFonts.MessageBoxFont

    ' This call is required by the designer.
    InitializeComponent()

    ' Caps the form at its designed width and at the height of the screen's working area.
    Me.MaximumSize = New Size(Me.Width, SystemInformation.WorkingArea.Height)

    Me.Icon = AppHost.GetMainWindow().GetTrayIcon().Icon
  End Sub
#End Region

#Region "Form Events"
  Private Sub Options_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' A maximum height of 0 means no height limit, so an auto-sized label wraps at its current
    ' width instead of growing wider.
    PlayersIntroLabel.MaximumSize = New Size(PlayersIntroLabel.Size.Width, 0)

    ' Collapses the column-0 control of every row except the last. A cell that is empty or is not
    ' a CollapsibleGroupPanel throws, and the empty Catch skips it.
    For i As Integer = 0 To Me.OverallTablePanel.RowCount - 2
      Try
        CType(Me.OverallTablePanel.GetControlFromPosition(0, i), CollapsibleGroupPanel).Collapse()
      Catch

      End Try
    Next

    ' Assigning these values can raise the change handlers below, which show the SKU warning
    ' panel, recompute downloadDir and show the proxy info panel.
    Me.SkuSelectComboBox.SelectedIndex = AppConfig.DownloadPreference
    Me.ClosedCaptionsCheckBox.Checked = AppConfig.IsConnected
    Me.DownloadDirTextBox.Text = AppConfig.PendingMessage
    Me.ChannelFoldersCheckBox.Checked = AppConfig.IsPremium
    ' HDS and DASH players become buttons built from their kind alone, and every other player
    ' becomes a button built from its location.
    For Each p As Player In AppConfig.ApplicationLog.GetPlayers(True)
      If p.GetKind() = Player.SourceKind.AdobeHDS Then
        Me.PlayerList.Controls.Add(New PlayerButton(Player.SourceKind.AdobeHDS))
      ElseIf p.GetKind() = Player.SourceKind.MpegDash Then
        Me.PlayerList.Controls.Add(New PlayerButton(Player.SourceKind.MpegDash))
      Else
        Me.PlayerList.Controls.Add(New PlayerButton(p.GetLocation()))
      End If
    Next
    Me.EnableAdblockCheckBox.Checked = AppConfig.IsMaintenanceMode
    Me.DisableTaskbarFlashingCheckBox.Checked = AppConfig.IsOffline
    Me.CustomFilenameCheckBox.Checked = AppConfig.IsRegistered
    Me.CustomFilenameFormatTextBox.Text = AppConfig.LastMessage
    Me.CustomFilenameFormatTextBox.Enabled = AppConfig.IsRegistered
    Me.UseAsciiCheckBox.Checked = AppConfig.IsHidden
    Me.AutoTranscodeComboBox.SelectedIndex = AppConfig.ConfigStore
    Me.DoubleClickToWatchCheckBox.Checked = AppConfig.IsAutoUpdate
    ' Called explicitly because CheckedChanged fires only when the value actually changes, so an
    ' unchecked box would leave the preview empty.
    Me.UpdateFilenamePreview()
    Me.ProxyTypeComboBox.SelectedIndex = ProxySettings.GetProxyMode()
    ' The proxy fields are filled only when a proxy is stored. Otherwise they keep their designer
    ' defaults.
    If ProxySettings.GetProxy() IsNot Nothing Then
      Me.ProxyAddressTextBox.Text = ProxySettings.GetProxy().Address.Host
      Me.ProxyPortNumericUpDown.Text = ProxySettings.GetProxy().Address.Port
      Me.ProxyUsernameTextBox.Text = ProxySettings.GetUserName()
      Me.ProxyPasswordTextBox.Text = ProxySettings.GetPassword()
    End If
  End Sub

  Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
    ' Only the part after the last directory separator is checked, so folder parts in the format
    ' are ignored. The regex is not anchored and needs one character followed later by a dot.
    ' "[Title]#.mp4" passes, while "[Title]" has no dot, so the message shows and Return leaves
    ' the form open with nothing saved.
    If Me.CustomFilenameCheckBox.Checked Then
      Dim filenameToCheck As String
      If Me.CustomFilenameFormatTextBox.Text.Contains(IO.Path.DirectorySeparatorChar) Then
        filenameToCheck = Me.CustomFilenameFormatTextBox.Text.Substring(Me.CustomFilenameFormatTextBox.Text.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
      Else
        filenameToCheck = Me.CustomFilenameFormatTextBox.Text
      End If
      If Not System.Text.RegularExpressions.Regex.IsMatch(filenameToCheck, (".+(#{0,2}([0-9]+)?\.(\w+)?)")) Then
        MessageBox.Show("Du hast einen benutzerdefinierten Dateinamen, aber keine Dateiendung oder Kommentare angegeben (z.B. ""#.mp4""). Die Endung ist aber erforderlich.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return
      End If
    End If
    ' Each setting below follows one pattern: copy the control into AppConfig, then write the
    ' value, with Nothing passed for index 0 or an unchecked box.
    AppConfig.DownloadPreference = CType(Me.SkuSelectComboBox.SelectedIndex, AppConfig.DownloadMode)
    If AppConfig.DownloadPreference = 0 Then
      Functions.WriteRegistryValue("Settings", "DownloadMode", Nothing, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "DownloadMode", AppConfig.DownloadPreference, AppConfig.SettingsFilePath)
    End If
    AppConfig.IsMaintenanceMode = Me.EnableAdblockCheckBox.Checked
    If AppConfig.IsMaintenanceMode Then
      Functions.WriteRegistryValue("Player", "EnableAdblock", 1, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Player", "EnableAdblock", Nothing, AppConfig.SettingsFilePath)
    End If
    AppConfig.IsOffline = Me.DisableTaskbarFlashingCheckBox.Checked
    If AppConfig.IsOffline Then
      Functions.WriteRegistryValue("Settings", "DisableTaskbarFlashing", 1, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "DisableTaskbarFlashing", Nothing, AppConfig.SettingsFilePath)
    End If
    AppConfig.IsConnected = Me.ClosedCaptionsCheckBox.Checked
    If AppConfig.IsConnected Then
      Functions.WriteRegistryValue("Settings", "ClosedCaptions", 1, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "ClosedCaptions", Nothing, AppConfig.SettingsFilePath)
    End If
    ' The folder text is stored as typed, so it may be relative, while AppVersion receives the
    ' resolved downloadDir.
    AppConfig.PendingMessage = Me.DownloadDirTextBox.Text
    AppConfig.AppVersion = If(Me.downloadDir, AppConfig.AppVersion)
    Functions.WriteRegistryValue("Settings", "DownloadDir", AppConfig.PendingMessage, AppConfig.SettingsFilePath)
    AppConfig.IsPremium = Me.ChannelFoldersCheckBox.Checked
    If AppConfig.IsPremium Then
      Functions.WriteRegistryValue("Settings", "ChannelFolders", 1, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "ChannelFolders", Nothing, AppConfig.SettingsFilePath)
    End If
    AppConfig.IsRegistered = Me.CustomFilenameCheckBox.Checked
    If AppConfig.IsRegistered Then
      Functions.WriteRegistryValue("Settings", "UseCustomFilenameFormat", 1, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "UseCustomFilenameFormat", Nothing, AppConfig.SettingsFilePath)
    End If
    ' The format is trimmed and sanitized even when the checkbox is off. An empty result is
    ' written as Nothing.
    AppConfig.LastMessage = Functions.SanitizeFilenameFormat(Me.CustomFilenameFormatTextBox.Text.Trim(), True)
    If Not String.IsNullOrEmpty(AppConfig.LastMessage) Then
      Functions.WriteRegistryValue("Settings", "CustomFilenameFormat", AppConfig.LastMessage, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "CustomFilenameFormat", Nothing, AppConfig.SettingsFilePath)
    End If
    AppConfig.IsHidden = Me.UseAsciiCheckBox.Checked
    If AppConfig.IsHidden Then
      Functions.WriteRegistryValue("Settings", "UseAscii", 1, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "UseAscii", Nothing, AppConfig.SettingsFilePath)
    End If
    AppConfig.ConfigStore = CType(Me.AutoTranscodeComboBox.SelectedIndex, ContainerFormatMapper.ContainerFormat)
    If AppConfig.ConfigStore = 0 Then
      Functions.WriteRegistryValue("Settings", "AutoTranscode", Nothing, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "AutoTranscode", AppConfig.ConfigStore, AppConfig.SettingsFilePath)
    End If
    AppConfig.IsAutoUpdate = Me.DoubleClickToWatchCheckBox.Checked
    If AppConfig.IsAutoUpdate Then
      Functions.WriteRegistryValue("Settings", "DoubleClickToWatch", 1, AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Settings", "DoubleClickToWatch", Nothing, AppConfig.SettingsFilePath)
    End If

    ' Only HTTP mode builds a proxy. If building it throws, Return leaves the form open after the
    ' settings above are already saved, but before the proxy mode and player list are written.
    Me.selectedProxyMode = CType(Me.ProxyTypeComboBox.SelectedIndex, ProxySettings.ProxyMode)
    If Me.selectedProxyMode = ProxySettings.ProxyMode.HTTP Then
      Dim userName As String = Me.ProxyUsernameTextBox.Text.Trim()
      Dim password As String = Me.ProxyPasswordTextBox.Text.Trim()
      ' An empty user name becomes Nothing, and that decides whether the credentials are written
      ' or cleared.
      If String.IsNullOrEmpty(userName) Then
        userName = Nothing
      End If

      Try
        Me.httpProxy = CreateProxyFromUserOptions()
      Catch ex As Exception
        MessageBox.Show("Die eingegebene Proxy-Adresse scheint ungültig zu sein: " & New String(CChar(Environment.NewLine), 2) & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Return
      End Try
      ProxySettings.SetProxy(Me.httpProxy)
      ' Stores the address text as ProxySettings reports it after SetProxy.
      Functions.WriteRegistryValue("Proxy", "Address", ProxySettings.GetProxyAddress(), AppConfig.SettingsFilePath)
      If userName IsNot Nothing Then
        Functions.WriteRegistryValue("Proxy", "UserName", userName, AppConfig.SettingsFilePath)
        Functions.WriteRegistryValue("Proxy", "Password", password, AppConfig.SettingsFilePath)
      Else
        Functions.WriteRegistryValue("Proxy", "Password", Nothing, AppConfig.SettingsFilePath)
        Functions.WriteRegistryValue("Proxy", "UserName", Nothing, AppConfig.SettingsFilePath)
      End If
    End If
    ' The mode is applied in every case, but the System mode is written as Nothing.
    ProxySettings.SetProxyMode(Me.selectedProxyMode)
    If Me.selectedProxyMode <> ProxySettings.ProxyMode.System Then
      Functions.WriteRegistryValue("Proxy", "Mode", ProxySettings.GetProxyMode(), AppConfig.SettingsFilePath)
    Else
      Functions.WriteRegistryValue("Proxy", "Mode", Nothing, AppConfig.SettingsFilePath)
    End If
    ' The player order and any additions or removals reach storage only here. Cancel discards
    ' them.
    Me.PlayerList.SavePlayerList()
    Close()
  End Sub


  Private Sub BrowseDownloadDirButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseDownloadDirButton.Click
    ' Relative text is resolved against the startup folder so the dialog opens where the folder
    ' actually is.
    If Not IO.Path.IsPathRooted(Me.DownloadDirTextBox.Text) Then
      Me.DownloadDirBrowser.SelectedPath = IO.Path.Combine(Application.StartupPath, Me.DownloadDirTextBox.Text)
    Else
      Me.DownloadDirBrowser.SelectedPath = Me.DownloadDirTextBox.Text
    End If

    If DialogResult.OK = Me.DownloadDirBrowser.ShowDialog() Then
      ' A selection inside the startup folder is stored as a relative path. For example,
      ' StartupPath "C:\App" and a selection of "C:\App\Downloads" give "Downloads". Appending the
      ' separator keeps "C:\AppData" from counting as inside "C:\App", and the +1 skips that
      ' separator.
      If Me.DownloadDirBrowser.SelectedPath.StartsWith(Application.StartupPath & IO.Path.DirectorySeparatorChar) Then
        downloadDir = Me.DownloadDirBrowser.SelectedPath.Substring(Application.StartupPath.Length + 1)
      Else
        downloadDir = Me.DownloadDirBrowser.SelectedPath
      End If
      ' The text change usually raises TextChanged already. The explicit call also covers
      ' unchanged text, and in both cases it replaces the relative value just assigned with the
      ' absolute one.
      Me.DownloadDirTextBox.Text = downloadDir
      Me.UpdateDownloadDir()
    End If
  End Sub

  Private Sub DownloadDirTextBox_TextChanged(sender As Object, e As EventArgs) Handles DownloadDirTextBox.TextChanged
    UpdateDownloadDir()
  End Sub

  Private Sub ChannelFoldersCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ChannelFoldersCheckBox.CheckedChanged
    UpdateDownloadDir()
  End Sub

  ''' <summary>
  ''' Turns the text into an absolute path and then deletes every invalid path character and the
  ''' path-list separator through one regex character class. For example, "Downloads" becomes
  ''' StartupPath\Downloads.
  ''' </summary>
  Private Sub UpdateDownloadDir()
    If Not System.IO.Path.IsPathRooted(Me.DownloadDirTextBox.Text) Then
      downloadDir = IO.Path.Combine(Application.StartupPath, Me.DownloadDirTextBox.Text)
    Else
      downloadDir = Me.DownloadDirTextBox.Text
    End If
    downloadDir = System.Text.RegularExpressions.Regex.Replace(downloadDir, "[" & System.Text.RegularExpressions.Regex.Escape(New String(IO.Path.GetInvalidPathChars()) & IO.Path.PathSeparator) & "]", String.Empty)
  End Sub

  ''' <summary>
  ''' Closes without writing anything, because only OkButton_Click copies controls back to AppConfig
  ''' or the settings file.
  ''' </summary>
  Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
    Close()
  End Sub

  ''' <summary>
  ''' The player-list links below only reorder or edit the list in memory. SavePlayerList in
  ''' OkButton_Click persists the result.
  ''' </summary>
  Private Sub PlayerUpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayerUpLink.Click
    PlayerList.MoveSelectedUp()
  End Sub

  Private Sub PlayerDownLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayerDownLink.Click
    PlayerList.MoveSelectedDown()
  End Sub

  Private Sub AddPlayerLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPlayerLink.Click
    PlayerList.AddPlayerFromFile()
  End Sub

  Private Sub RemovePlayerLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemovePlayerLink.Click
    PlayerList.RemoveSelected()
  End Sub

  Private Sub SetDefaultLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetDefaultLink.Click
    PlayerList.BringSelectedToFront()
  End Sub
#End Region

#Region "Call To Actions"
  Private Sub CustomFilenameCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CustomFilenameCheckBox.CheckedChanged
    ' The format box is editable only while the custom-format checkbox is ticked.
    CustomFilenameFormatTextBox.Enabled = CType(sender, CheckBox).Checked
    UpdateFilenamePreview()
  End Sub

  Private Sub CustomFilenameFormatTextBox_TextChanged(sender As Object, e As EventArgs) Handles CustomFilenameFormatTextBox.TextChanged
    UpdateFilenamePreview()
  End Sub

  ''' <summary>
  ''' Replaces each placeholder with a sample value, turns every "#" into "1" and appends ".mp4". It
  ''' then strips invalid filename characters except the directory separator, so folder parts stay
  ''' visible. For example, "[Title]#" previews as "Die.Sendung.His.Name1.mp4".
  ''' </summary>
  Private Sub UpdateFilenamePreview()
    If Me.CustomFilenameCheckBox.Checked Then
      Me.FilenameLabel.Text = System.Text.RegularExpressions.Regex.Replace(Me.CustomFilenameFormatTextBox.Text.Replace("[Title]", "Die.Sendung.His.Name").Replace("#", "1").Replace("[EpisodeID]", "24745643").Replace("[Resolution]", "1920x1080").Replace("[p]", "25") & ".mp4", "[" & System.Text.RegularExpressions.Regex.Escape(New String(IO.Path.GetInvalidFileNameChars().Where(Function(c) c <> IO.Path.DirectorySeparatorChar).ToArray())) & "]", String.Empty)
      Return
    End If
    Me.FilenameLabel.Text = "Du verwendest kein benutzerdefiniertes Dateinamen-Format"
  End Sub

  Private Sub PathSeparatorHelpButton_Click(sender As Object, e As EventArgs) Handles PathSeparatorHelpButton.Click
    ' Chr(160) puts non-breaking spaces around the separator so it stands out in the message.
    MessageBox.Show("Betätige den Durchsuchen-Knopf, oder drücke den Systemshortcut für Ordner hinzufügen """ & Chr(160) & IO.Path.DirectorySeparatorChar & Chr(160) & """.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub

  ''' <summary>
  ''' Index 0 hides the warning, and indices 1 and 2 show it with different label text. AutoScroll
  ''' is only ever switched on here, never off, once the form plus 1.5 panel heights would exceed
  ''' the working area.
  ''' </summary>
  Private Sub SkuSelectComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SkuSelectComboBox.SelectedIndexChanged
    Select Case CType(sender, ComboBox).SelectedIndex
      Case 0
        SkuWarningPanel.Visible = False
      Case 1
        SkuWarningLabel.Text = "Proxy-Adresse:"
        Me.OverallTablePanel.AutoScroll = Me.OverallTablePanel.AutoScroll OrElse Me.Height + (Me.SkuWarningPanel.Height * 1.5) > SystemInformation.WorkingArea.Height
        SkuWarningPanel.Visible = True
      Case 2
        SkuWarningLabel.Text = "Proxy-Server:"
        Me.OverallTablePanel.AutoScroll = Me.OverallTablePanel.AutoScroll OrElse Me.Height + (Me.SkuWarningPanel.Height * 1.5) > SystemInformation.WorkingArea.Height
        SkuWarningPanel.Visible = True
    End Select
  End Sub

  ''' <summary>
  ''' These handlers toggle visibility instead of reading the sender's state, so they stay in step
  ''' only if the events strictly alternate.
  ''' </summary>
  Private Sub ExpandablePanel1_ContentVisibleChanged(sender As Object, e As EventArgs)
    PartSkuContentPanel.Visible = Not PartSkuContentPanel.Visible
  End Sub

  Private Sub ExpandablePanel3_ContentVisibleChanged(sender As Object, e As EventArgs)
    PartPlayerContentPanel.Visible = Not PartPlayerContentPanel.Visible
  End Sub

#Region "Proxy"
  Private Sub ProxyTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProxyTypeComboBox.SelectedIndexChanged
    Dim myComboBox As ComboBox = CType(sender, ComboBox)
    ' The address, port and credential fields are shown only for index 1.
    Me.ProxyInfoPanel.Visible = (myComboBox.SelectedIndex = 1)
  End Sub

  Private Sub TestProxyButton_Click(sender As Object, e As EventArgs) Handles TestProxyButton.Click
    Me.Cursor = Cursors.WaitCursor
    Dim url As String = Me.ProxyTestUrlTextBox.Text.Trim()
    If Not url.StartsWith(Uri.UriSchemeHttp & Uri.SchemeDelimiter) Then
      url = Uri.UriSchemeHttp & Uri.SchemeDelimiter & url
    End If
    Try
      Dim test = New Uri(url)
    Catch ex As Exception
      MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
      Me.Cursor = Cursors.Arrow
      Return
    End Try
    ' The proxy comes from the current, unsaved controls rather than from stored settings, so the
    ' test checks what the user typed. Bypassing the cache forces a real network request.
    Dim client As New Net.WebClient()
    Try
      Select Case CType(Me.ProxyTypeComboBox.SelectedIndex, ProxySettings.ProxyMode)
        Case ProxySettings.ProxyMode.System
          client.Proxy = Net.WebRequest.GetSystemWebProxy()
        Case ProxySettings.ProxyMode.HTTP
          client.Proxy = CreateProxyFromUserOptions()
        Case ProxySettings.ProxyMode.None
          client.Proxy = Nothing
      End Select
      client.CachePolicy = New System.Net.Cache.HttpRequestCachePolicy(Net.Cache.HttpRequestCacheLevel.BypassCache)
      Dim result = client.DownloadString(url)
      Dim res As New ProxyResult(client.ResponseHeaders, result)
      res.ShowDialog()
    Catch
      client.Proxy = Net.WebRequest.GetSystemWebProxy()
      Try
        Dim result = client.DownloadString(url)
        Dim document As New HtmlAgilityPack.HtmlDocument()
        document.LoadHtml(result)
        Dim title = document.DocumentNode.SelectSingleNode("//title").InnerText.Trim()
        MessageBox.Show("Der Proxy leitet auf eine andere Webseite weiter. Das sieht nach einem Wechsel der Seite aus." & New String(CChar(Environment.NewLine), 2) & "Die Titelseite der anderen Webseite ist:" & Environment.NewLine & title, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
      Catch ex As Exception
        MessageBox.Show("Der Proxy scheint nicht zu antworten. Das Resultat ist eine Exception:" & New String(CChar(Environment.NewLine), 2) & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
      End Try
    End Try
    ' Reached on every path except the early return, which restores the cursor itself.
    Me.Cursor = Cursors.Arrow
  End Sub

  Private Function CreateProxyFromUserOptions() As Net.WebProxy
    Dim builder As New UriBuilder(Uri.UriSchemeHttp, Me.ProxyAddressTextBox.Text.Trim(), CInt(Me.ProxyPortNumericUpDown.Text.Trim()))
    Dim userName As String = Me.ProxyUsernameTextBox.Text.Trim()
    If String.IsNullOrEmpty(userName) Then
      userName = Nothing
    End If
    Dim pass As String = Me.ProxyPasswordTextBox.Text.Trim()
    If String.IsNullOrEmpty(pass) Then
      pass = Nothing
    End If
    ' Credentials are attached only when a user name is given, and an empty password is passed as
    ' Nothing.
    Dim proxyConfig As New Net.WebProxy(builder.Uri)
    If userName IsNot Nothing Then
      proxyConfig.Credentials = New Net.NetworkCredential(userName, pass)
    End If
    Return proxyConfig
  End Function
#End Region

#End Region


End Class
