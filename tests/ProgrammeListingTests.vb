Imports System.Data.SQLite
Imports System.Reflection
Imports Captvty

''' <summary>
''' A window's workers report back on the test's own thread when it pumps, as on the program's,
''' where its default window is the one the test opens; without it the test thread may have no
''' context, and they report on pool threads, at once. The runner waits for them after the test: a test
''' with it ends only once the workers it started have ended.
''' </summary>
Public Class WindowsFormsContextAttribute
    Inherits Xunit.Sdk.BeforeAfterTestAttribute
    Private _previous As Threading.SynchronizationContext

    Public Overrides Sub Before(methodUnderTest As Reflection.MethodInfo)
        _previous = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New TestThreadContext())
    End Sub

    ''' <summary>
    ''' The runner's own continuations must not wait for a test thread that no longer pumps.
    ''' </summary>
    Public Overrides Sub After(methodUnderTest As Reflection.MethodInfo)
        Threading.SynchronizationContext.SetSynchronizationContext(_previous)
    End Sub

    Private NotInheritable Class TestThreadContext
        Inherits Threading.SynchronizationContext
        Private ReadOnly _control As New Control()

        Public Sub New()
            _control.CreateControl()
        End Sub

        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            _control.BeginInvoke(d, state)
        End Sub
    End Class
End Class

<WindowsFormsContext>
Public Class ProgrammeListingTests
    Inherits WindowTest

    ''' <summary>
    ''' Pumps the window's messages until the condition holds or the time (ten seconds) passes.
    ''' </summary>
    Friend Shared Function WaitFor(condition As Func(Of Boolean), Optional milliseconds As Integer = 10000) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If watch.ElapsedMilliseconds > milliseconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    <Fact>
    Public Sub CatalogueChannelListsTheProgrammesOfTheChosenCategoryNewestFirst()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim previous As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Dim window As Main = Captvty.My.MyProject.Forms.Main
        Try
            ' The catalogue of channel 1, at the path the program names for it.
            Using connection As New SQLiteConnection("Data Source=" & Path.Combine(folder, StringTable.GetText(-352526704)))
                connection.Open()
                Using command As New SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Catalogue.sql")), connection)
                    command.ExecuteNonQuery()
                End Using
                Using command As New SQLiteCommand("INSERT INTO categories (name) VALUES ('News'), ('Films');" &
                    "INSERT INTO programs VALUES ('1', 'n', 'Morning news', '05/01', '08:00', '2026-01-05 07:00:00', 1800, 'img1', 'http://localhost/1', 'd1', 'News')," &
                    "('2', 'n', 'Evening news', '05/01', '20:00', '2026-01-05 19:00:00', 1800, 'img2', 'http://localhost/2', 'd2', 'News')," &
                    "('3', 'f', 'A film', '04/01', '21:00', '2026-01-04 20:00:00', 5400, 'img3', 'http://localhost/3', 'd3', 'Films')", connection)
                    command.ExecuteNonQuery()
                End Using
            End Using

            window.Show()
            window.tf1Button.PerformClick()
            Assert.Equal(CInt(AppData.Channel.TF1), AppData.SelectedChannelIndex)
            Assert.True(WaitFor(Function() window.categories.Enabled AndAlso window.categories.Items.Count = 3))
            Assert.Equal({"News", "Films"}, window.categories.Items.Cast(Of String)().Skip(1).ToArray())

            window.categories.SelectedIndex = 1
            window.categories.pw()
            Dim worker As DownloadWorker = DirectCast(GetType(Main).GetField("_downloadWorker", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(window), DownloadWorker)
            Assert.True(WaitFor(Function() Not worker.IsBusy AndAlso window.programsListView.Items.Count = 2))
            Application.DoEvents()

            Dim rows As ChannelListItem() = window.programsListView.Items.Cast(Of ChannelListItem)().ToArray()
            Assert.Equal({"Evening news", "Morning news"}, rows.Select(Function(row) row.SubItems(1).Text).ToArray())
            Assert.Equal(New Date(2026, 1, 5, 20, 0, 0), rows(0).Created2)
            Assert.Equal("05/01/2026 20:00", rows(0).SubItems(2).Text)
            Assert.Equal("News", rows(0).SubItems(3).Text)
            Assert.Equal("http://localhost/2", rows(0).Identifier2)
            Assert.Equal(TimeSpan.FromMinutes(30), rows(0).Duration2)

            ' The busy state ends with the listing; the commands wait for a programme to be shown.
            Assert.True(WaitFor(Function() Not window.stopProgramsButton.Enabled AndAlso Not window.UseWaitCursor))
            Assert.False(window.saveProgramInfosButton.Enabled)
            PreviewTests.ClickRow(window, rows(0))
            Assert.True(WaitFor(Function() window.summaryTab.IsLoaded))
            Assert.True(window.saveProgramInfosButton.Enabled AndAlso window.watchButton.Enabled AndAlso window.downloadButton.Enabled)
            window.france2Button.PerformClick()
            Assert.False(window.saveProgramInfosButton.Enabled OrElse window.watchButton.Enabled OrElse window.downloadButton.Enabled)
        Finally
            window.Close()
            AppConfig.SetIsClosing(False)
            Environment.CurrentDirectory = previous
        End Try
    End Sub

End Class
