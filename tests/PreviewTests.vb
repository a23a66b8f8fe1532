Imports System.Net
Imports System.Reflection
Imports Captvty

<WindowsFormsContext>
Public Class PreviewTests
    Inherits WindowTest

    Private Shared Function Field(page As ItemPreviewPage, name As String) As Object
        Return GetType(ItemPreviewPage).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(page)
    End Function

    ''' <summary>
    ''' Selects a row as a click of the user does.
    ''' </summary>
    Friend Shared Sub ClickRow(window As Main, row As ChannelListItem)
        row.Selected = True
        GetType(ProgramsListView).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window.programsListView, New Object() {EventArgs.Empty})
    End Sub

    Private Shared Function NewRow(channel As Integer, title As String, address As String) As ChannelListItem
        Dim row As New ChannelListItem With {.Length2 = CUInt(channel), .Source2 = title, .Text = title, .Genre2 = "What the programme is about.", .Identifier2 = address}
        row.Created2 = New Date(2026, 3, 2, 20, 50, 0)
        row.Visible2 = True
        row.SubItems.AddRange(New String() {title, "Lundi 2 mars", "Magazine"})
        Return row
    End Function

    <Fact>
    Public Sub SelectedProgrammeShowsOnTheSummaryAndItsDetailsAreSaved()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim window As Main = Captvty.My.MyProject.Forms.Main
        Try
            window.Show()
            Assert.False(window.saveProgramInfosButton.Enabled)
            AppConfig.AppVersion = folder
            AppData.SelectedChannelIndex = CInt(AppData.Channel.M6)
            Dim row As ChannelListItem = NewRow(CInt(AppData.Channel.M6), "The evening magazine", "http://localhost/")
            window.programsListView.Items.Add(row)
            ClickRow(window, row)
            Assert.True(ProgrammeListingTests.WaitFor(Function() window.summaryTab.IsLoaded))
            Assert.Equal("The evening magazine", Field(window.summaryTab, "itemTitle"))
            Assert.Equal(Functions.FormatDate(row.Created2, True), Field(window.summaryTab, "dateText"))

            window.saveProgramInfosButton.PerformClick()
            Dim saved As String = Directory.GetFiles(folder).Single()
            Assert.StartsWith("The evening magazine", Path.GetFileName(saved))
            Dim text As String = File.ReadAllText(saved)
            Assert.StartsWith("The evening magazine", text)
            Assert.Contains("What the programme is about.", text)
        Finally
            window.Close()
            AppConfig.SetIsClosing(False)
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ProgrammeWhoseDetailsFailEndsItsLoadAndFreesTheButtons()
        Dim window As Main = Captvty.My.MyProject.Forms.Main
        Try
            window.Show()
            AppData.SelectedChannelIndex = CInt(AppData.Channel.Noovo)
            ' This channel's details come from an address that gives nothing here.
            Dim row As ChannelListItem = NewRow(CInt(AppData.Channel.Noovo), "A programme", "http://127.0.0.1/")
            window.programsListView.Items.Add(row)
            ClickRow(window, row)
            Assert.True(ProgrammeListingTests.WaitFor(Function() Not CBool(Field(window.summaryTab, "isWaiting"))))
            Assert.True(window.downloadButton.Enabled AndAlso window.watchButton.Enabled AndAlso window.saveProgramInfosButton.Enabled)
        Finally
            window.Close()
            AppConfig.SetIsClosing(False)
        End Try
    End Sub

    <Fact>
    Public Sub CatalogueChannelProgrammeFetchesItsPageForDetails()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim requested As Boolean
        Dim window As New Main()
        Using listener As New HttpListener()
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            listener.Start()
            listener.BeginGetContext(Sub(result)
                                         Dim context As HttpListenerContext = listener.EndGetContext(result)
                                         requested = True
                                         context.Response.StatusCode = 404
                                         context.Response.Close()
                                     End Sub, Nothing)
            Try
                window.Show()
                AppData.SelectedChannelIndex = CInt(AppData.Channel.NT1)
                Dim row As ChannelListItem = NewRow(CInt(AppData.Channel.NT1), "A series", "http://127.0.0.1:" & port & "/programme")
                window.programsListView.Items.Add(row)
                ClickRow(window, row)
                Assert.True(ProgrammeListingTests.WaitFor(Function() window.summaryTab.IsLoaded))
                Assert.True(requested)
            Finally
                window.Close()
                AppConfig.SetIsClosing(False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ProgrammeListTellsItsResize()
        Using window As New Main()
            Dim resized As Boolean
            AddHandler window.programsListView.Resize, Sub() resized = True
            window.programsListView.Size = New Size(window.programsListView.Width + 40, window.programsListView.Height + 40)
            Assert.True(resized)
        End Using
    End Sub

End Class
