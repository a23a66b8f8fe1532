Imports System.Reflection
Imports Captvty
Imports Captvty.Downloaders

Public Class CustomAddressTests
    Inherits WindowTest

    <Fact>
    Public Sub AnAddressNoProviderHandlesListsNothingAndSaysSo()
        Using window As New Main()
            window.Show()
            window.customUrlButton.PerformClick()
            window.customUrlComboBox.Text = "http://127.0.0.1:9/programme"
            window.customHttpUrlOkButton.PerformClick()
            Assert.Equal(0, window.foundLinksPanel.Controls.Count)
            Assert.Equal("No stream found at this address.", window.lblCustomUrlStatus.Text)
            Assert.Equal(StreamProviderSelector.Providers.Count, window.customProvidersComboBox.Items.Count)
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub TheChosenProviderAloneReceivesThePage()
        Dim asked As New List(Of StreamProvider)
        Dim chosen As New PageRecorder(asked, False)
        ' Without a choice the first recorder, which takes every host, would receive the page.
        StreamProviderSelector.Providers.AddRange({New PageRecorder(asked, True), chosen})
        Try
            Using window As New Main()
                window.Show()
                window.customUrlButton.PerformClick()
                window.customProvidersComboBox.SelectedIndex = StreamProviderSelector.Providers.IndexOf(chosen)
                window.customUrlComboBox.Text = "http://127.0.0.1:9/programme"
                window.customHttpUrlOkButton.PerformClick()
                Assert.Equal(New StreamProvider() {chosen}, asked.ToArray())
                window.Close()
            End Using
        Finally
            StreamProviderSelector.Providers.RemoveAll(Function(provider) TypeOf provider Is PageRecorder)
        End Try
        AppConfig.SetIsClosing(False)
    End Sub

    <Theory>
    <InlineData(GetType(ApiStreamProvider))>
    <InlineData(GetType(StreamProviders.TahitiNuiTelevision))>
    <InlineData(GetType(JsonStreamProvider))>
    Public Sub APageWithoutWhatTheChosenProviderReadsListsNothing(provider As Type)
        Using server As New LocalServer(), window As New Main()
            server.Add("page", "<html><body><p>A page without a player.</p></body></html>")
            window.Show()
            window.customUrlButton.PerformClick()
            window.customProvidersComboBox.SelectedIndex = StreamProviderSelector.Providers.FindIndex(Function(candidate) candidate.GetType() Is provider)
            window.customUrlComboBox.Text = server.Address & "page"
            window.customHttpUrlOkButton.PerformClick()
            Assert.Equal("No stream found at this address.", window.lblCustomUrlStatus.Text)
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    ''' <summary>
    ''' Notes each page it receives and passes it on.
    ''' </summary>
    Private NotInheritable Class PageRecorder
        Inherits StreamProvider

        Private ReadOnly _asked As List(Of StreamProvider)
        Private ReadOnly _takesEveryHost As Boolean

        Public Sub New(asked As List(Of StreamProvider), takesEveryHost As Boolean)
            _asked = asked
            _takesEveryHost = takesEveryHost
        End Sub

        Public Overrides Function HandlesThisDomain(host As String) As Boolean
            Return _takesEveryHost
        End Function

        Public Overrides Function GetURL(pageUri As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
            _asked.Add(Me)
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub AFoundStreamDownloadsThroughItsRowButton()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim segment As Byte() = Enumerable.Range(0, 3).SelectMany(Function(packet) New Byte() {&H47, 1, CByte(packet)}.Concat(Enumerable.Repeat(CByte(7), 185))).ToArray()
        ' The panel reaches the window through the program's default instance.
        Dim window As Main = Captvty.My.MyProject.Forms.Main
        Using server As New LocalServer()
            server.Add("list.m3u8", "#EXTM3U" & vbLf & "#EXTINF:4," & vbLf & "s1.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
            server.Files("s1.ts") = segment
            window.Show()
            AppConfig.AppVersion = folder
            window.customUrlButton.PerformClick()
            window.foundLinksPanel.AddFoundFileRow(New StreamProviderSelector.FoundFileCommandLine(server.Address & "list.m3u8", "programme", "ts", DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, server.Address & "list.m3u8", Nothing, False, Nothing, Nothing))
            ProgrammeListingTests.WaitFor(Function() False, 300)
            Dim button As Button = window.foundLinksPanel.Controls.OfType(Of Button)().Single()
            button.PerformClick()
            Dim row As DownloadListViewItem = window.downloadsListView.Items.Cast(Of DownloadListViewItem)().Single()
            Assert.True(ProgrammeListingTests.WaitFor(Function() row.GetState() = DownloadListViewItem.DownloadState.Terminated))
            Assert.StartsWith(folder, row.GetFileName())
            Assert.Equal(segment, IO.File.ReadAllBytes(row.GetFileName()))
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub AnRtmpDownloadGivesTheToolTheWholeOutputName()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' The tool the program names (AppConfig.StoreFolderPath2), here a script that writes down
        ' its arguments.
        DownloadTests.WriteArgumentsTool(folder, AppConfig.StoreFolderPath2)
        Dim previous As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        ' The panel reaches the window through the program's default instance.
        Dim window As Main = Captvty.My.MyProject.Forms.Main
        Try
            window.Show()
            AppConfig.AppVersion = folder
            window.customUrlButton.PerformClick()
            window.customUrlComboBox.Text = "rtmp://127.0.0.1:9/live/channel"
            window.customHttpUrlOkButton.PerformClick()
            window.rtmpUrlConfigurator.OutputNameText.Text = "my clip"
            window.rtmpUrlConfigurator.OkButton.PerformClick()
            Assert.True(ProgrammeListingTests.WaitFor(Function() window.downloadsListView.Items.Count = 1))
            Dim row As DownloadListViewItem = window.downloadsListView.Items.Cast(Of DownloadListViewItem)().Single()
            Assert.True(ProgrammeListingTests.WaitFor(Function() row.GetState() = DownloadListViewItem.DownloadState.Terminated))
            Dim arguments As String() = IO.File.ReadAllLines(Path.Combine(folder, "args.txt"))
            Assert.Equal(Path.Combine(folder, "Streams", "my clip.flv"), arguments(Array.IndexOf(arguments, "--flv") + 1))
        Finally
            window.Close()
            AppConfig.SetIsClosing(False)
            Environment.CurrentDirectory = previous
        End Try
    End Sub

    <Fact>
    Public Sub AnRtmpAddressFillsThePanelAndGivesTheToolsProtocolNumber()
        Using window As New Main()
            window.Show()
            Dim panel As CustomUrlConfigurator = window.rtmpUrlConfigurator
            Dim address As String = "rtmpe://media.example:1936/ondemand//mp4:clips/show.mp4 swfUrl=http://media.example/player.swf"
            window.customUrlComboBox.Text = address
            panel.LoadUrl(address)
            Assert.Equal("media.example", panel.NOptionText.Text)
            Assert.Equal("1936", panel.COptionText.Text)
            Assert.Equal("ondemand", panel.AOptionText.Text)
            Assert.Equal("mp4:clips/show.mp4", panel.YOptionText.Text)
            Assert.Equal("http://media.example/player.swf", panel.WOptionText.Text)
            panel.LoadUrl("rtmp://media.example/live/channel")
            Assert.Equal("live", panel.AOptionText.Text)
            Assert.Equal("channel", panel.YOptionText.Text)

            panel.LoadUrl(address)
            panel.LOptionCheck.Checked = True
            Dim arguments As String = CStr(GetType(CustomUrlConfigurator).GetMethod("getCmdRtmpdump", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(panel, New Object() {False}))
            Assert.Contains(" --protocol 2 ", arguments & " ")
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

End Class
