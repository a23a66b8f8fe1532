Imports System.ComponentModel
Imports System.Net
Imports System.Reflection
Imports Captvty

''' <summary>
''' The listing of Main.6 for channels whose sources fail or answer oddly, run on a worker as
''' StartSearch runs it.
''' </summary>
Public Class ListingFaultTests
    Inherits WindowTest

    ''' <summary>
    ''' Runs the listing of a channel and category; False when it has not ended after ten seconds.
    ''' </summary>
    Private Shared Function ListingEnds(channel As UInteger, subIndex As UInteger) As Boolean
        Using window As New Main()
            Dim process As MethodInfo = GetType(Main).GetMethod("ProcessRequest", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim worker As New DownloadWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
            worker.SetChannelNumber(channel)
            worker.SetStartPage(subIndex)
            Dim ended As Boolean
            AddHandler worker.DoWork, Sub(s, args) process.Invoke(window, New Object() {s, args})
            AddHandler worker.RunWorkerCompleted, Sub(s, args) ended = True
            worker.RunWorkerAsync()
            Dim result As Boolean = ProgrammeListingTests.WaitFor(Function() ended)
            worker.CancelAsync()
            Return result
        End Using
    End Function

    <Fact>
    Public Sub PagedChannelEndsWhenItsPagesAnswerNothing()
        AppData.IncludedIds.Add("shows")
        AppData.NumericIds.Add(45)
        Try
            Assert.True(ListingEnds(32, 0))
        Finally
            AppData.IncludedIds.Clear()
            AppData.NumericIds.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub FeedChannelEndsWhenAFeedAnswersNothing()
        AppData.ProgramIdList.AddRange({"all", "news", "sport", "films"})
        Try
            Assert.True(ListingEnds(8, 0))
        Finally
            AppData.ProgramIdList.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub CategoryFeedIsAskedForUnderItsPrefix()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim requested As String = Nothing
        Dim titleFormat As String = AppData.TitleFormat
        Dim columnFormat As String = AppData.ColumnFormats(1)
        Using listener As New HttpListener()
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            listener.Start()
            listener.BeginGetContext(Sub(result)
                                         Dim context As HttpListenerContext = listener.EndGetContext(result)
                                         requested = context.Request.Url.AbsolutePath
                                         context.Response.StatusCode = 404
                                         context.Response.Close()
                                     End Sub, Nothing)
            AppData.TitleFormat = "http://127.0.0.1:" & port & "/{0}"
            AppData.ColumnFormats(1) = "films"
            Try
                Assert.True(ListingEnds(6, 1))
            Finally
                AppData.TitleFormat = titleFormat
                AppData.ColumnFormats(1) = columnFormat
            End Try
        End Using
        Assert.Equal("/" & StringTable.GetText(-352557445) & "films", requested)
    End Sub

    <Fact>
    Public Sub PagedChannelKeepsTheMinutesOfAListedTime()
        Using server As New LocalServer(), window As New Main()
            server.Add("page", "<li date=""12/03/2026 21h30"" href=""/programme"">Programme</li>")
            Dim request As New DownloadWorker With {.WorkerReportsProgress = True}
            Dim reader As New MessageReader
            reader.SetRequest(request)
            reader.SetInputText(server.Address & "page")
            reader.SetFooter("<li date=""(?<Date>[^""]*)"" href=""(?<URL>[^""]*)"">(?<Info1>[^<]*)</li>")
            reader.SetTextEncoding(Text.Encoding.UTF8)
            reader.SetIsCompressed(True)
            Dim search As MethodInfo = GetType(Main).GetMethod("RunSearch", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim ended As Boolean
            AddHandler request.DoWork, Sub(s, args) search.Invoke(window, New Object() {reader, args})
            AddHandler request.RunWorkerCompleted, Sub(s, args) ended = True
            request.RunWorkerAsync()
            Assert.True(ProgrammeListingTests.WaitFor(Function() ended))
            Assert.Equal(New DateTime(2026, 3, 12, 21, 30, 0), reader.GetEntries().Single().Created2)
        End Using
    End Sub

End Class
