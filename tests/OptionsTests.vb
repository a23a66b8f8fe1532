Imports System.Reflection
Imports System.Text
Imports Captvty

Public Class OptionsTests
    Inherits WindowTest

    Private Shared Function Setting(section As String, key As String) As String
        Dim buffer As New StringBuilder(1024)
        Functions.cgs(section, key, Nothing, buffer, buffer.Capacity, AppConfig.SettingsFilePath)
        Return buffer.ToString()
    End Function

    ''' <summary>
    ''' Runs the steps, one a tick, on the forms that open while the program waits in a dialog.
    ''' </summary>
    Private Shared Function Answer(ParamArray steps As Func(Of Boolean)()) As Timer
        Dim index As Integer = 0
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   If index < steps.Length AndAlso steps(index)() Then index += 1
                                   If index = steps.Length Then timer.Stop()
                               End Sub
        timer.Start()
        Return timer
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    <Fact>
    Public Sub ChangedOptionsAreWrittenAndReadBackAtTheNextStart()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim refused As Boolean
        Dim player As String = Path.GetTempFileName()
        Using window As New Main()
            window.Show()
            Dim answers As Timer = Answer(Function()
                       Dim options As Options = OpenForm(Of Options)()
                       If options Is Nothing Then Return False
                       options.DownloadDirTextBox.Text = folder
                       options.ChannelFoldersCheckBox.Checked = True
                       options.UseAsciiCheckBox.Checked = True
                       options.DoubleClickToWatchCheckBox.Checked = True
                       options.CustomFilenameCheckBox.Checked = True
                       options.CustomFilenameFormatTextBox.Text = "[Title]"
                       options.ProxyTypeComboBox.SelectedIndex = 1
                       options.ProxyAddressTextBox.Text = "127.0.0.1"
                       options.ProxyPortNumericUpDown.Value = 8080
                       options.BeginInvoke(New Action(Sub() options.OkButton.PerformClick()))
                       Return True
                   End Function,
                   Function()
                       ' The format without an extension is refused with a message: the dialog stays.
                       Dim message As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not TypeOf f Is Options AndAlso Not TypeOf f Is Main)
                       If message Is Nothing Then Return False
                       refused = OpenForm(Of Options)() IsNot Nothing
                       message.Close()
                       Return True
                   End Function,
                   Function()
                       Dim options As Options = OpenForm(Of Options)()
                       options.CustomFilenameFormatTextBox.Text = "[Title] - #.mp4"
                       ' What the players' Add… link runs; OK follows whatever it does.
                       options.BeginInvoke(New Action(Sub()
                                                          Try
                                                              options.PlayerList.AddPlayerFromFile()
                                                          Finally
                                                              options.OkButton.PerformClick()
                                                          End Try
                                                      End Sub))
                       Return True
                   End Function,
                   Function()
                       Dim picker As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not TypeOf f Is Options AndAlso Not TypeOf f Is Main)
                       If picker Is Nothing Then Return False
                       picker.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = player
                       picker.AcceptButton.PerformClick()
                       Return True
                   End Function,
                   Function()
                       ' A program the list does not know is added on Yes, the first button.
                       Dim question As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not TypeOf f Is Options AndAlso Not TypeOf f Is Main)
                       If question Is Nothing Then Return False
                       question.Controls.OfType(Of Button)().First().PerformClick()
                       Return True
                   End Function)
            window.optionsButton.PerformClick()
            answers.Stop()
            Assert.True(refused)
            Assert.Equal("-352578579127.0.0.1", window.proxyLabel.Text)
            window.Close()
        End Using
        Try
            Assert.Equal(folder, Setting("Settings", "DownloadDir"))
            Assert.Equal("1", Setting("Settings", "ChannelFolders"))
            Assert.Equal("[Title] - #.mp4", Setting("Settings", "CustomFilenameFormat"))
            Assert.Equal("127.0.0.1" & StringTable.aug(-352567664) & "8080", Setting("Proxy", "Address"))
            Assert.Equal(player, Setting(StringTable.GetString(-352486568), "2"))

            ' A new start: the values come back from the settings file.
            AppConfig.PendingMessage = String.Empty
            AppConfig.IsPremium = False
            AppConfig.IsHidden = False
            AppConfig.IsAutoUpdate = False
            AppConfig.LastMessage = Nothing
            ProxySettings.SetProxy(Nothing)
            ProxySettings.SetProxyMode(ProxySettings.ProxyMode.Off)
            Using window As New Main()
                window.Show()
                Assert.Equal(folder, AppConfig.PendingMessage)
                Assert.Equal(folder, AppConfig.AppVersion)
                Assert.True(AppConfig.IsPremium)
                Assert.True(AppConfig.IsHidden)
                Assert.True(AppConfig.IsAutoUpdate)
                Assert.True(AppConfig.IsRegistered)
                Assert.Equal("[Title] - #.mp4", AppConfig.LastMessage)
                Assert.Equal(ProxySettings.ProxyMode.On, ProxySettings.GetProxyMode())
                Assert.Equal(8080, ProxySettings.GetProxy().Address.Port)
                window.Close()
            End Using
        Finally
            For Each key As String In {"DownloadDir", "ChannelFolders", "UseCustomFilenameFormat", "CustomFilenameFormat", "UseAscii", "DoubleClickToWatch", "DownloadMode"}
                Functions.cgs("Settings", key, Nothing, AppConfig.SettingsFilePath)
            Next
            Functions.cgs("Proxy", Nothing, Nothing, AppConfig.SettingsFilePath)
            Functions.cgs(StringTable.GetString(-352486568), Nothing, Nothing, AppConfig.SettingsFilePath)
            ProxySettings.SetProxyMode(ProxySettings.ProxyMode.Off)
            AppConfig.IsRegistered = False
            AppConfig.IsPremium = False
            AppConfig.IsHidden = False
            AppConfig.IsAutoUpdate = False
            AppConfig.SetIsClosing(False)
        End Try
    End Sub

    <Fact>
    Public Sub QualityChosenToKeepIsWrittenWhereOptionsKeepIt()
        Using window As New Main()
            window.Show()
            AppConfig.DownloadPreference = AppConfig.DownloadMode.Prompt
            Dim sources As New List(Of Main.ImageSource) From {
                New Main.ImageSource With {.Name = "High", .Path = "http://localhost/high.m3u8"},
                New Main.ImageSource With {.Name = "Low", .Path = "http://localhost/low.m3u8"}}
            Answer(Function()
                       Dim resolver As ImageResolver = OpenForm(Of ImageResolver)()
                       If resolver Is Nothing Then Return False
                       DirectCast(GetType(ImageResolver).GetField("_remember", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(resolver), CheckBox).Checked = True
                       resolver.DialogResult = DialogResult.OK
                       Return True
                   End Function)
            Try
                Dim chosen As String = window.videoSku.Invoke("http://localhost/low.m3u8", Date.Now, sources, New ChannelListItem(), False)
                Assert.Equal("http://localhost/low.m3u8", chosen)
                Assert.Equal("1", Setting("Settings", "DownloadMode"))
            Finally
                Functions.cgs("Settings", "DownloadMode", Nothing, AppConfig.SettingsFilePath)
                Functions.cgs("JSON", Nothing, Nothing, AppConfig.SettingsFilePath)
                AppConfig.DownloadPreference = AppConfig.DownloadMode.Prompt
                window.Close()
                AppConfig.SetIsClosing(False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ARemovedPlayerLeavesNothingSelectedToMove()
        Dim failure As Exception = Nothing
        Dim removed As Boolean
        Using window As New Main()
            window.Show()
            Dim answers As Timer = Answer(Function()
                       Dim options As Options = OpenForm(Of Options)()
                       If options Is Nothing Then Return False
                       ' What the players' Add… link adds for a picked program.
                       Dim custom As New PlayerButton(Path.GetTempFileName())
                       options.PlayerList.Controls.Add(custom)
                       Try
                           ' The player's group may be folded: the click reaches the button as the user's does.
                           GetType(PlayerButton).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(custom, New Object() {EventArgs.Empty})
                           options.PlayerList.RemoveSelected()
                           options.PlayerList.MoveSelectedUp()
                           options.PlayerList.MoveSelectedDown()
                           options.PlayerList.BringSelectedToFront()
                           removed = Not options.PlayerList.Controls.Contains(custom)
                       Catch ex As Exception
                           failure = ex
                       End Try
                       options.BeginInvoke(New Action(Sub() options.CancelButton.PerformClick()))
                       Return True
                   End Function)
            window.optionsButton.PerformClick()
            answers.Stop()
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
        Assert.Null(failure)
        Assert.True(removed)
    End Sub

End Class
