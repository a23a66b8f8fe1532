' Wires the main form's channel buttons either to background loads that fill the channel selector
' or to direct fills from data already in AppData. Most click handlers follow one sequence: call
' bmw(True) on the status provider, clear the AppData lists that the load fills, tag a new
' DownloadWorker with the button's buq() value, attach a DoWork, ProgressChanged and
' RunWorkerCompleted trio, start it, then disable the selector. Work methods such as
' FetchChannelList and LoadCachedItems send each item they find through ReportProgress, and the
' progress handlers append it to an AppData list. Completion handlers such as ShowSortedChannels
' rebuild the selector only while the worker's number still equals AppData.SelectedChannelIndex.
' The remaining buttons skip the worker and fill the selector from a ready AppData array or from a
' single placeholder entry.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Text
Imports Newtonsoft.Json.Linq

Partial Public Class Main
    Inherits Form

    Private Sub ClickLoadLiveChannels(sender As Object, e As EventArgs) Handles d8Button.Click
        GetStatusProvider().bmw(True)
        AppData.ChannelIdList.Clear()
        AppData.ProgramIdList.Clear()
        ' Seeds each list with one entry, the first with the same StringTable entry the
        ' placeholder handlers show and the second with Nothing, so both lists start at the same
        ' length before any result arrives.
        AppData.ChannelIdList.Add(StringTable.aug(-352551658))
        AppData.ProgramIdList.Add(Nothing)
        ' Progress reporting is switched on so that the DoWork handler's ReportProgress calls
        ' reach the ProgressChanged handler.
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        ' The button's buq() value is stored on the worker so a completion handler can compare it
        ' with AppData.SelectedChannelIndex and discard results when the two no longer match.
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchArrayItems
        AddHandler worker.ProgressChanged, AddressOf CollectArrayItems
        AddHandler worker.RunWorkerCompleted, AddressOf ShowArrayItems
        ' While the load runs, the channel images are hidden, the logo is shown and focus moves to
        ' the programs list.
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        ' The selector stays disabled until a completion handler enables it again, and
        ' ShowSortedChannels does so only when items were found.
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickResetSelection(sender As Object, e As EventArgs)
        GetChannelSelector().pw()
    End Sub

    ''' <summary>
    ''' Clears FavoriteIds and HiddenIds, the same pair that ClickLoadEpg and ClickLoadMovies clear,
    ''' before LoadDatabaseEntries starts reporting.
    ''' </summary>
    Private Sub ClickLoadChannelList(sender As Object, e As EventArgs) Handles tmcButton.Click
        GetStatusProvider().bmw(True)
        AppData.FavoriteIds.Clear()
        AppData.HiddenIds.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf LoadDatabaseEntries
        AddHandler worker.ProgressChanged, AddressOf AddDatabaseEntry
        AddHandler worker.RunWorkerCompleted, AddressOf ShowDatabaseEntries
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadEpg(sender As Object, e As EventArgs) Handles nt1Button.Click
        GetStatusProvider().bmw(True)
        AppData.FavoriteIds.Clear()
        AppData.HiddenIds.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf LoadDatabaseTitles
        AddHandler worker.ProgressChanged, AddressOf AddDatabaseTitle
        AddHandler worker.RunWorkerCompleted, AddressOf ShowDatabaseTitles
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    ''' <summary>
    ''' Handles two buttons, and each one passes its own buq() value, so the completion check can
    ''' tell which button started the load.
    ''' </summary>
    Private Sub ClickLoadRecordings(sender As Object, e As EventArgs) Handles nrj12Button.Click, cherie25Button.Click
        GetStatusProvider().bmw(True)
        AppData.StreamPairs.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        ' Unlike most worker handlers, this one leaves the channel images, the logo and the focus
        ' of the programs list as they are.
        AddHandler worker.DoWork, AddressOf ScrapeTitledLinks
        AddHandler worker.ProgressChanged, AddressOf AddTitledLink
        AddHandler worker.RunWorkerCompleted, AddressOf ShowTitledLinks
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadFavorites(sender As Object, e As EventArgs) Handles lcpButton.Click
        GetStatusProvider().bmw(True)
        AppData.CredentialPairs.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        ' Like ClickLoadRecordings, this handler leaves the images, logo and focus unchanged; only
        ' CredentialPairs is cleared first.
        AddHandler worker.DoWork, AddressOf ScrapeLinkedTitles
        AddHandler worker.ProgressChanged, AddressOf AddLinkedTitle
        AddHandler worker.RunWorkerCompleted, AddressOf ShowLinkedTitles
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadArchive(sender As Object, e As EventArgs) Handles publicSenatButton.Click
        GetStatusProvider().bmw(True)
        AppData.SeenIds.Clear()
        AppData.QueuedIds.Clear()
        ' Seeds SeenIds with the placeholder entry and QueuedIds with String.Empty, so both start
        ' with one entry.
        AppData.SeenIds.Add(StringTable.aug(-352551658))
        AppData.QueuedIds.Add(String.Empty)
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf ScrapeNonZeroNodes
        AddHandler worker.ProgressChanged, AddressOf AddNodeEntry
        AddHandler worker.RunWorkerCompleted, AddressOf ShowNodeEntries
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    ''' <summary>
    ''' TimeSlotLabels must hold at least one entry, because setting SelectedIndex to 0 on an empty
    ''' item list throws; ShowDefaultItems and ShowVlItems rely on the same array.
    ''' </summary>
    Private Sub ShowLoadedItems(sender As Object, e As EventArgs) Handles france4Button.Click
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.AddRange(AppData.TimeSlotLabels)
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    Private Sub ClickLoadSeries(sender As Object, e As EventArgs) Handles bfmtvButton.Click
        GetStatusProvider().bmw(True)
        AppData.FailedIds.Clear()
        AppData.RetryIds.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchJsonPairs
        AddHandler worker.ProgressChanged, AddressOf AddJsonPair
        AddHandler worker.RunWorkerCompleted, AddressOf ShowJsonPairs
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadSeasons(sender As Object, e As EventArgs) Handles bfmBusinessButton.Click
        GetStatusProvider().bmw(True)
        AppData.ExpiredIds.Clear()
        AppData.SkippedIds.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchJsonPairsAlt
        AddHandler worker.ProgressChanged, AddressOf AddJsonPairAlt
        AddHandler worker.RunWorkerCompleted, AddressOf ShowJsonPairsAlt
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ShowSeasonItems(sender As Object, e As EventArgs) Handles iteleButton.Click
        GetChannelSelector().Items.Clear()
        ' ToArray takes a copy of AcceptHeaders as it stands now, so later changes to that
        ' collection reach the selector only when this runs again.
        GetChannelSelector().Items.AddRange(AppData.AcceptHeaders.ToArray())
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    Private Sub ClickLoadEpisodes(sender As Object, e As EventArgs) Handles btnD17.Click
        GetStatusProvider().bmw(True)
        AppData.CookieNames.Clear()
        AppData.CookieValues.Clear()
        ' Seeds the name list with the placeholder entry and the value list with Nothing, so both
        ' start with one entry.
        AppData.CookieNames.Add(StringTable.aug(-352551658))
        AppData.CookieValues.Add(Nothing)
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchArrayEntries
        AddHandler worker.ProgressChanged, AddressOf CollectArrayEntries
        AddHandler worker.RunWorkerCompleted, AddressOf ShowArrayEntries
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    ''' <summary>
    ''' RedirectTargets must not be empty, for the same reason as TimeSlotLabels in ShowLoadedItems.
    ''' </summary>
    Private Sub ShowEpisodeItems(sender As Object, e As EventArgs) Handles gulliButton.Click
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.AddRange(AppData.RedirectTargets)
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    Private Sub ShowDefaultItems(sender As Object, e As EventArgs) Handles franceOButton.Click
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.AddRange(AppData.TimeSlotLabels)
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    Private Sub ClickLoadMovies(sender As Object, e As EventArgs) Handles hd1Button.Click
        GetStatusProvider().bmw(True)
        AppData.FavoriteIds.Clear()
        AppData.HiddenIds.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf LoadDatabaseUrls
        AddHandler worker.ProgressChanged, AddressOf AddDatabaseUrl
        AddHandler worker.RunWorkerCompleted, AddressOf ShowDatabaseUrls
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadGenres(sender As Object, e As EventArgs) Handles lEquipe21Button.Click
        GetStatusProvider().bmw(True)
        AppData.LanguageList.Clear()
        AppData.RegionList.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchJsonTokens
        AddHandler worker.ProgressChanged, AddressOf CollectJsonTokens
        AddHandler worker.RunWorkerCompleted, AddressOf ShowJsonTokens
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    ''' <summary>
    ''' Leaves the selector disabled, holding only the placeholder entry, with that entry selected,
    ''' so no other choice is offered.
    ''' </summary>
    Private Sub ShowNoneItem(sender As Object, e As EventArgs) Handles numero23Button.Click
        GetChannelSelector().Enabled = False
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.Add(StringTable.aug(-352551658))
        GetChannelSelector().SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Ends in the same state as ShowNoneItem.
    ''' </summary>
    Private Sub ShowEmptyItem(sender As Object, e As EventArgs) Handles histoireButton.Click
        GetChannelSelector().Enabled = False
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.Add(StringTable.aug(-352551658))
        GetChannelSelector().SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' PlaybackUrls must not be empty, because SelectedIndex 0 needs an item to exist.
    ''' </summary>
    Private Sub ShowUrItems(sender As Object, e As EventArgs) Handles rmcDecouverteButton.Click
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.AddRange(AppData.PlaybackUrls)
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    ''' <summary>
    ''' Clears only LocalizedPairs and leaves the images, logo and focus unchanged, as ClickLoadUl
    ''' also does.
    ''' </summary>
    Private Sub ClickLoadUk(sender As Object, e As EventArgs) Handles lciButton.Click
        GetStatusProvider().bmw(True)
        AppData.LocalizedPairs.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchLinkTuples
        AddHandler worker.ProgressChanged, AddressOf CollectLinkTuples
        AddHandler worker.RunWorkerCompleted, AddressOf ShowSortedLinkTuples
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadUl(sender As Object, e As EventArgs) Handles franceinfoButton.Click
        GetStatusProvider().bmw(True)
        AppData.FallbackPairs.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchAbsoluteLinkTuples
        AddHandler worker.ProgressChanged, AddressOf CollectAbsoluteLinkTuples
        AddHandler worker.RunWorkerCompleted, AddressOf ShowAbsoluteLinkTuples
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    ''' <summary>
    ''' Three lists are cleared here rather than the usual one or two, because MatchPageEntries and
    ''' its handlers work with all three.
    ''' </summary>
    Private Sub ClickLoadUmUnOo(sender As Object, e As EventArgs) Handles idf1Button.Click
        GetStatusProvider().bmw(True)
        AppData.ExcludedIds.Clear()
        AppData.IncludedIds.Clear()
        AppData.NumericIds.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf MatchPageEntries
        AddHandler worker.ProgressChanged, AddressOf AddMatchedEntry
        AddHandler worker.RunWorkerCompleted, AddressOf ShowMatchedEntries
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ResetSelection(sender As Object, e As EventArgs)
        GetChannelSelector().pw()
    End Sub

    Private Sub ShowVlItems(sender As Object, e As EventArgs) Handles outreMer1ereButton.Click
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.AddRange(AppData.TimeSlotLabels)
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    Private Sub ClickLoadVg(sender As Object, e As EventArgs) Handles tv5MondeButton.Click
        GetStatusProvider().bmw(True)
        AppData.DeviceTags.Clear()
        AppData.DeviceNotes.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchSectionLinks
        AddHandler worker.ProgressChanged, AddressOf CollectNamePairs
        AddHandler worker.RunWorkerCompleted, AddressOf ShowNamePairs
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    ''' <summary>
    ''' Ends in the same state as ShowNoneItem.
    ''' </summary>
    Private Sub ShowPlaceholderItem(sender As Object, e As EventArgs) Handles equidiaButton.Click
        GetChannelSelector().Enabled = False
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.Add(StringTable.aug(-352551658))
        GetChannelSelector().SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' RequestHeaders must not be empty, for the same reason as the other array-backed handlers.
    ''' </summary>
    Private Sub ShowVlListItems(sender As Object, e As EventArgs) Handles rtbfButton.Click
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.AddRange(AppData.RequestHeaders)
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    ''' <summary>
    ''' ErrorTitles must not be empty, for the same reason as the other array-backed handlers.
    ''' </summary>
    Private Sub ShowVpItems(sender As Object, e As EventArgs) Handles rtsButton.Click
        GetChannelSelector().Items.Clear()
        GetChannelSelector().Items.AddRange(AppData.ErrorTitles)
        GetChannelSelector().SelectedIndex = 0
        GetChannelSelector().Enabled = True
    End Sub

    Private Sub ClickLoadVu(sender As Object, e As EventArgs) Handles iciToutvButton.Click
        GetStatusProvider().bmw(True)
        AppData.HostNames.Clear()
        AppData.PortNames.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchNameValuePairs
        AddHandler worker.ProgressChanged, AddressOf CollectNameValues
        AddHandler worker.RunWorkerCompleted, AddressOf ShowNameValues
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadVw(sender As Object, e As EventArgs) Handles vTeleButton.Click
        GetStatusProvider().bmw(True)
        AppData.RouteTriples.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchTripleEntries
        AddHandler worker.ProgressChanged, AddressOf CollectTripleEntries
        AddHandler worker.RunWorkerCompleted, AddressOf ShowTripleEntries
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadVz(sender As Object, e As EventArgs) Handles beinSportButton.Click
        GetStatusProvider().bmw(True)
        AppData.RouteHosts.Clear()
        AppData.RoutePaths.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchHtmlLinks
        AddHandler worker.ProgressChanged, AddressOf CollectHtmlLinks
        AddHandler worker.RunWorkerCompleted, AddressOf ShowHtmlLinks
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadWd(sender As Object, e As EventArgs) Handles btnFrance24.Click
        GetStatusProvider().bmw(True)
        AppData.ProxyHeaders.Clear()
        AppData.ProxyCookies.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchDeserializedTokens
        AddHandler worker.ProgressChanged, AddressOf CollectDeserializedTokens
        AddHandler worker.RunWorkerCompleted, AddressOf ShowDeserializedTokens
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    Private Sub ClickLoadWg(sender As Object, e As EventArgs) Handles NinthChannelButton.Click
        GetStatusProvider().bmw(True)
        AppData.ProxyBypassList.Clear()
        AppData.ProxyAllowList.Clear()
        Dim worker As New DownloadWorker With {.WorkerReportsProgress = True}
        worker.SetChannelNumber(DirectCast(sender, ChannelButton).buq())
        AddHandler worker.DoWork, AddressOf FetchRegexMatches
        AddHandler worker.ProgressChanged, AddressOf CollectRegexMatches
        AddHandler worker.RunWorkerCompleted, AddressOf ShowRegexMatches
        GetChannelImages().Visible = False
        GetLogoPicture().Visible = True
        GetProgramsList().Focus()
        worker.RunWorkerAsync()
        GetChannelSelector().Enabled = False
    End Sub

    ''' <summary>
    ''' Fetches in two steps: the first response supplies a URL under a StringTable token path, and
    ''' the second response supplies item objects. Each item becomes a (name, id) tuple sent through
    ''' ReportProgress. An empty response or a missing URL token ends the method without reporting
    ''' anything, so nothing is added to ChannelPairs.
    ''' </summary>
    Private Sub FetchChannelList(e As DownloadWorker, args As DoWorkEventArgs)
        Dim response As String
        Dim urlToken As JToken
        Dim url As String
        Dim items As IEnumerable(Of JToken)
        ' The result is used as the response text, and a null or empty result stops the chain
        ' here.
        response = Functions.cgs(StringTable.aug(-352526425), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(response) Then
            ' SelectToken returns Nothing when the path matches nothing, and the next check turns
            ' that into an early exit; a response that is not valid JSON makes JToken.Parse throw
            ' instead.
            urlToken = JToken.Parse(response).SelectToken(StringTable.aug(-352526398))
            If urlToken IsNot Nothing Then
                url = urlToken.Value(Of String)()
                ' The second request uses the same options as the first; only the URL changes, and
                ' it is taken from the first response.
                response = Functions.cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
                If Not String.IsNullOrEmpty(response) Then
                    ' SelectTokens can match several tokens, and each match is read as an object
                    ' that holds the id and name properties.
                    items = JToken.Parse(response).SelectTokens(StringTable.aug(-352526839))
                    For Each item As JToken In items
                        Dim id As String = item.Value(Of String)(StringTable.aug(-352526779))
                        Dim name As String = item.Value(Of String)(StringTable.aug(-352526670))
                        ' The name goes in Item1 and the id in Item2, because ShowSortedChannels
                        ' displays Item1 and sorts on Item2.
                        Dim pair As New Tuple(Of String, String)(name, id)
                        ' The percentage is always 0; only UserState carries data.
                        e.ReportProgress(0, pair)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs once per ReportProgress call in report order, so ChannelPairs keeps the item order of
    ''' the second response.
    ''' </summary>
    Private Sub AddReportedChannel(sender As Object, e As ProgressChangedEventArgs)
        Dim pair As Tuple(Of String, String) = DirectCast(e.UserState, Tuple(Of String, String))
        AppData.ChannelPairs.Add(pair)
    End Sub

    Private Sub ShowSortedChannels(e As DownloadWorker, args As RunWorkerCompletedEventArgs)
        ' Runs only while AppData.SelectedChannelIndex still equals CLng(e.GetChannelNumber()); otherwise
        ' the selector is left untouched and ChannelPairs keeps what was collected.
        If AppData.SelectedChannelIndex = CLng(e.GetChannelNumber()) Then
            ' Clearing first keeps old entries from mixing with the new list.
            GetChannelSelector().Items.Clear()
            If AppData.ChannelPairs.Count > 0 Then
                ' Each pair gets key 0 when its id equals the StringTable key and 1 otherwise.
                ' Because OrderBy is stable, matching pairs move to the front and all others keep
                ' their order: (A,x),(B,k),(C,y) with k as the key becomes (B,k),(A,x),(C,y). The
                ' sorted list replaces ChannelPairs, so the selector's indexes match ChannelPairs.
                AppData.ChannelPairs = AppData.ChannelPairs.OrderBy(Function(pair As Tuple(Of String, String))
                                                                        If pair.Item2 = StringTable.aug(-352583582) Then
                                                                            Return 0
                                                                        Else
                                                                            Return 1
                                                                        End If
                                                                    End Function).ToList()
                ' Only names are shown; selector index i corresponds to ChannelPairs(i), which
                ' holds the id.
                GetChannelSelector().Items.AddRange(AppData.ChannelPairs.Select(Function(pair As Tuple(Of String, String)) pair.Item1).ToArray())
                GetChannelSelector().Enabled = True
            Else
                ' With no pairs, a single fallback entry is shown and Enabled is not touched, so
                ' the selector keeps whatever Enabled state it had.
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            ' Both branches leave at least one item, so index 0 always exists.
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Reports the first column of every row returned by the SQLite command from
    ''' WatStreamProvider.ProgressWorker, one ReportProgress call per row. The Using blocks dispose
    ''' the reader and the command even when the loop ends early. Any exception while executing or
    ''' reading stops the loop without a report, so the completion handler sees only the rows sent
    ''' before it.
    ''' </summary>
    Private Sub LoadCachedItems(e As DownloadWorker, args As DoWorkEventArgs)
        Using command As SQLiteCommand = StreamProviders.WatStreamProvider.ProgressWorker(StringTable.aug(-352526704))
            Try
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim value As String = reader.GetString(0)
                        e.ReportProgress(0, value)
                    End While
                End Using
            Catch ex As Exception
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Converts the reported value with CStr and appends it to FavoriteIds in the order the rows
    ''' were read.
    ''' </summary>
    Private Sub AddCachedItem(sender As Object, e As ProgressChangedEventArgs)
        AppData.FavoriteIds.Add(CStr(e.UserState))
    End Sub

    ''' <summary>
    ''' Acts only while AppData.SelectedChannelIndex equals the worker's number, so a stale worker
    ''' leaves both the selector and FavoriteIds unchanged.
    ''' </summary>
    Private Sub ShowCachedItems(e As DownloadWorker, args As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = CLng(e.GetChannelNumber()) Then
            GetChannelSelector().Items.Clear()
            If AppData.FavoriteIds.Count > 0 Then
                ' The StringTable header is inserted into FavoriteIds itself, so the list keeps it
                ' afterwards: rows a and b give [header, a, b], three selector items, with the
                ' header selected.
                AppData.FavoriteIds.Insert(0, StringTable.aug(-352526690))
                GetChannelSelector().Items.AddRange(AppData.FavoriteIds.ToArray())
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                ' With no rows, the shared fallback entry is shown and selected, and Enabled is
                ' left as it was.
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

End Class
