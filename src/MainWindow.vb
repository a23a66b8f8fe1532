' Loads show names into a channel picker and then fills a programs list from web pages, using
' background workers. DiscoverPrograms queries a JSON listing for each pair in
' AppData.HttpHeaderPairs and reports (name, id) tuples. OnDiscoveryProgress gathers these into
' AppData.PendingHeaderPairs, and OnDiscoveryCompleted copies them into the selector. StartSearch
' cancels the current DownloadWorker, clears the list and starts a new one. RunSearch handles one
' page on a MessageReader: it parses the fetched text into ChannelListItem entries, adds them to
' the shared entries list and the request's ItemCount, and reports them. OnSearchCompleted counts
' finished pages under a lock.
Imports HtmlAgilityPack
Imports Captvty.StreamProviders
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.ComponentModel

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Private Sub DiscoverPrograms(sender As DownloadWorker, e As DoWorkEventArgs)
        ' This status tuple, with Nothing as its id, reaches OnDiscoveryProgress like every show
        ' tuple, so it is appended to PendingHeaderPairs too.
        Dim progress = New Tuple(Of String, String)("Fetching all shows list RTBF...", Nothing)
        sender.ReportProgress(0, progress)

        ' Item1 of each pair fills the chaine filter in the URL, and Item2 becomes the bracketed
        ' prefix. For example, Item2 "A" and title "News" give "[A] News".
        For Each chaine In AppData.HttpHeaderPairs
            ' Only page 1 is requested, with size=1000, and no later page is fetched. A Nothing
            ' result skips this channel and moves on to the next pair.
            Dim rtbfAllShows = StreamProviders.Arte.FetchJson($"http://www.rtbf.be/api/list?type=video&q=all:all&filter=chaine:{chaine.Item1}&media=video&sort=alpha&hl=20&page=1&size=1000")

            If Not rtbfAllShows Is Nothing Then
                For Each showItem In rtbfAllShows.SelectToken("page")
                    Dim Name = $"[{chaine.Item2}] {showItem.SelectToken("title")}"
                    Dim idprog = showItem.SelectToken("idprog")

                    progress = New Tuple(Of String, String)(Name, CStr(idprog))
                    sender.ReportProgress(0, progress)
                Next
            End If
        Next
    End Sub

    Private Sub OnDiscoveryProgress(sender As Object, e As ProgressChangedEventArgs)
        ' Only appends. OnDiscoveryCompleted then reads the list in the order the reports arrived.
        AppData.PendingHeaderPairs.Add(DirectCast(e.UserState, Tuple(Of String, String)))
    End Sub

    Private Sub OnDiscoveryCompleted(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        ' The picker is filled only while SelectedChannelIndex still equals this worker's
        ' GetChannelNumber(). Otherwise the result is dropped.
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            ' The selector is cleared before it is refilled. Because every item then comes from
            ' PendingHeaderPairs, a selector index points to the same position in that list, where
            ' Item2 holds the id.
            GetChannelSelector().Items.Clear()

            If AppData.PendingHeaderPairs.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.PendingHeaderPairs.Select(Function(elem) elem.Item1).ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add("no result")
            End If

            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    Private Sub StartSearch(sender As Object, e As EventArgs) Handles categories.SelectionChangeCommitted
        GetStatusProvider().bmw(True) : GetStartButton().Enabled = False : GetChannelMenuButton().Enabled = False : GetPrimaryButton().Enabled = False

        Try
            ' CancelAsync only asks the old worker to stop. Its loops notice this through
            ' CancellationPending. Setting BatchDone releases any wait on the old batch. Any
            ' exception from these calls is swallowed, so the new search still starts.
            _downloadWorker.CancelAsync()
            _downloadWorker.BatchDone.Set()
        Catch generatedExceptionName As Exception
            ' cancel "exceptions"
        End Try

        ' When this setting is on, every cell is blanked and redrawn before Clear removes the
        ' rows.
        If AppConfig.StartupState.anw() Then
            For Each item As ListViewItem In GetProgramsList().Items
                For Each subitem As ListViewItem.ListViewSubItem In item.SubItems
                    subitem.Text = Nothing
                Next
            Next

            GetProgramsList().Refresh()
        End If

        GetProgramsList().Items.Clear()
        GetChannelImages().Visible = False : GetLogoPicture().Visible = True
        GetProgramsList().Focus()

        ' Each search gets a new worker. Its channel number and start page are set before
        ' RunWorkerAsync so that ProcessRequest can read them. OnDiscoveryCompleted also compares
        ' GetChannelNumber with the current selection.
        Dim asme As New DownloadWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        asme.SetChannelNumber(CUInt(AppData.SelectedChannelIndex))
        asme.SetStartPage(CUInt(DirectCast(sender, ComboBox).SelectedIndex))

        AddHandler asme.DoWork, Sub(s As Object, args As DoWorkEventArgs) ProcessRequest(DirectCast(s, DownloadWorker), args)
        AddHandler asme.ProgressChanged, Sub(s As Object, args As ProgressChangedEventArgs) HandleProgressChanged(DirectCast(s, DownloadWorker), args)
        AddHandler asme.RunWorkerCompleted, Sub(s As Object, args As RunWorkerCompletedEventArgs) HandleDownloadCompleted(DirectCast(s, DownloadWorker), args)

        ' The field is assigned before the worker starts, so the next StartSearch cancels this
        ' worker and not an older one.
        _downloadWorker = asme

        _downloadWorker.RunWorkerAsync()

        ' The default sort, column 2 descending, is applied once. Later searches keep whatever
        ' sort is in place.
        If _columnsSorted = False Then
            _columnSorter.SetSortColumn(2)
            _columnSorter.SetSortOrder(SortOrder.Descending)
            MoveSortMarker(-1, 2)
            GetProgramsList().Sort()
            _columnsSorted = True
        End If
    End Sub

    Private Sub RunSearch(sender As MessageReader, e As DoWorkEventArgs)
        ' The chunk index feeds Rank2. GetFooter supplies the pattern that each entry is matched
        ' with.
        Dim day As UInteger = sender.GetChunkIndex(), url As String = sender.GetInputText(), regpat As String = sender.GetFooter()
        sender.GetSeparator()
        ' mt counts the entries made from this page only. ItemCount on the shared request counts
        ' entries across all pages.
        Dim mt As UInteger = 0, time As String = Nothing
        Dim cookies As CookieContainer = Nothing, ckstr As String = Nothing, results As String

        ' The fetched text comes back from Functions.cgs. If it is Nothing or empty, no parsing or
        ' progress report happens.
        results = Functions.cgs(
                         url,
                         cookies,
                         Nothing,
                         Nothing,
                         Nothing,
                         ckstr, Not sender.GetIsCompressed(),
                         Nothing,
                         Nothing,
                         sender.GetTextEncoding(),
                         False, 0, False, False,
                         Nothing,
                         Nothing)

        If Not String.IsNullOrEmpty(results) Then
            ' Requests whose GetChannelNumber() is 100 are parsed as HTML, and all others through
            ' regex patterns.
            If sender.GetRequest().GetChannelNumber() = 100 Then
                Dim rtbfDoc = New HtmlAgilityPack.HtmlDocument()
                rtbfDoc.LoadHtml(results)

                Dim lvItems = rtbfDoc.DocumentNode.SelectNodes("//li[contains(@class,'list-li') and contains(@class,'vignette')]")
                ' When no list items match, this returns without reporting progress.
                If (Not lvItems Is Nothing) Then
                    For Each lvItem In lvItems
                        ' This check runs before every item. A search that is cancelled or no
                        ' longer busy stops partway through the page and reports nothing.
                        If Not sender.GetRequest().IsBusy Or sender.GetRequest().CancellationPending Then
                            Exit Sub
                        End If

                        ' The title and the first child of the datetime link are joined as "title
                        ' - subinfo". If subinfo is empty, the title stands alone.
                        Dim info = lvItem.SelectSingleNode("./a[@class='media-element-title white details']").InnerText.Trim(),
                            subinfo = lvItem.SelectSingleNode("./a[@class='media-element-datetime white']").FirstChild.InnerText.Trim()
                        If Not String.IsNullOrEmpty(subinfo) Then info += " - " + subinfo

                        Dim tbl = New ChannelListItem(AppData.Channel.RTBF, info, String.Empty, Nothing, lvItem.SelectSingleNode("./a[contains(@class,'media-element') and contains(@class,'screenshot')]").Attributes("href").Value.Trim(), lvItem.SelectSingleNode("./a[@class='media-element-image img-oh']").Attributes("style").Value.Trim())

                        tbl.Visible2 = False
                        Try
                            ' A parse failure is swallowed, and Created2 keeps the value it had
                            ' before.
                            tbl.Created2 = DateTime.ParseExact(lvItem.SelectSingleNode("./a/span[@class='media-element-duration gray small']").InnerText.Trim(), "It mm.ss", Functions.cgn)
                        Catch ex As Exception
                        End Try

                        Dim chars = tbl.Created2.ToString(TextResources.aug(-352580143), Functions.cgn).ToCharArray()
                        chars(0) = Char.ToUpper(chars(0))

                        tbl.Visible2 = False
                        ' The subitem order here is source, formatted date, genre. This matches
                        ' the regex branch, so both kinds of entry line up in the same columns.
                        tbl.SubItems.AddRange(New String() {tbl.Source2, New String(chars), tbl.Genre2})
                        tbl.ToolTipText = tbl.Source2

                        sender.GetEntries().Add(tbl)
                        With sender.GetRequest()
                            .ItemCount += 1UI
                        End With
                        mt += 1UI
                    Next
                Else
                    Exit Sub
                End If
            Else
                ' Only the first whole match of the header pattern is kept. With no match, Value
                ' is an empty string, so the Matches call below finds nothing.
                If Not String.IsNullOrEmpty(sender.GetHeader()) Then results = Regex.Match(results, sender.GetHeader(), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(0).Value

                ' ExplicitCapture keeps only named groups. A group name the pattern lacks yields
                ' an empty Value, which the checks below treat as absent.
                Dim mc As MatchCollection = Regex.Matches(results, regpat, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                For Each mat As Match In mc
                    If Not sender.GetRequest().IsBusy Or sender.GetRequest().CancellationPending Then
                        Exit Sub
                    End If

                    ' For example, chunk index 2 and the third entry (mt = 2) give Rank2 202.
                    ' Ranks follow page order while a page yields fewer than 100 entries.
                    Dim tbl = New ChannelListItem With {.Rank2 = CUInt((day * 100) + mt), .Length2 = sender.GetRequest().GetChannelNumber()}

                    ' Info1 is preferred. When the selected channel is 1, Info2 is used instead.
                    ' Otherwise neither Source2 nor a subitem is set.
                    If Not String.IsNullOrEmpty(mat.Groups("Info1").Value.Trim()) Then
                        tbl.Source2 = WebUtility.HtmlDecode(mat.Groups("Info1").Value.Trim())
                        tbl.SubItems.Add(WebUtility.HtmlDecode(mat.Groups("Info1").Value.Trim()))
                    ElseIf AppData.SelectedChannelIndex = 1 Then
                        tbl.Source2 = WebUtility.HtmlDecode(mat.Groups("Info2").Value.Trim())
                        tbl.SubItems.Add(WebUtility.HtmlDecode(mat.Groups("Info2").Value.Trim()))
                    End If

                    ' The check uses the global SelectedChannelIndex, not the request's channel.
                    ' For example, "Show" and Chanel "X" give "Show - X".
                    If AppData.SelectedChannelIndex = 100 AndAlso Not String.IsNullOrEmpty(mat.Groups("Chanel").Value.Trim()) Then
                        tbl.Source2 = $"{tbl.Source2} - {WebUtility.HtmlDecode(mat.Groups("Chanel").Value.Trim())}"
                        tbl.SubItems(1).Text = tbl.Source2
                    End If

                    ' Setting Text also sets SubItems(0), so Source2 shows in the first column as
                    ' well.
                    tbl.Text = tbl.Source2

                    If Not String.IsNullOrEmpty(mat.Groups("CoverLink").Value) Then
                        tbl.Url2 = mat.Groups("CoverLink").Value
                    End If

                    tbl.Identifier2 = mat.Groups("URL").Value

                    If Not mat.Groups("URL").Value.ToLower().StartsWith("http") Then
                        tbl.Identifier2 = sender.GetRequest().BaseUrl + tbl.Identifier2
                    End If

                    ' The item's Name, which is also its key in the ListView, is the full URL.
                    tbl.Name = tbl.Identifier2

                    If Not String.IsNullOrEmpty(mat.Groups("Date").Value) Then
                        ' For example, "1er mars 21h" becomes "1mars 21h" here and "1mars 21:00"
                        ' after the next line. "21h30" keeps its minutes: the next line leaves it,
                        ' and the "h" to ":" replacement after it gives "21:30".
                        Dim value As String = Regex.Replace(mat.Groups("Date").Value, "(?<=\d)er ", "")
                        value = Regex.Replace(value, "\b(0?\d|1\d|2[0-3])h(?!\d)", "$1:00")
                        value = value.Replace(TextResources.aug(-352529866), "").Replace(TextResources.aug(-352529860), TextResources.aug(-352529874)).Replace(TextResources.aug(-352529896), TextResources.aug(-352529913)).Replace(TextResources.aug(-352529806), TextResources.aug(-352529795)).Replace(" - ", "").Replace("h"c, ":"c)
                        Try
                            ' Parsing uses the Functions.cgn culture. A failure is swallowed and
                            ' leaves Created2 unchanged.
                            tbl.Created2 = DateTime.Parse(value, Functions.cgn)
                        Catch
                        End Try

                        ' A time of exactly 00:00:00 selects the format from TextResources, except
                        ' on channels 1 and 18. Every other time, and those two channels, use
                        ' AppConfig.ProfilePath as the format.
                        If tbl.Created2.Hour = 0 AndAlso tbl.Created2.Minute = 0 AndAlso tbl.Created2.Second = 0 AndAlso tbl.Length2 <> 1 AndAlso tbl.Length2 <> 18 Then
                            time = tbl.Created2.ToString(TextResources.aug(-352580143), Functions.cgn)
                        Else
                            time = tbl.Created2.ToString(AppConfig.ProfilePath, Functions.cgn)
                        End If

                        Dim chars = time.ToCharArray()
                        chars(0) = Char.ToUpper(chars(0))

                        tbl.SubItems.Add(New String(chars))
                    Else
                        ' The empty placeholder keeps the Info2 text below in the third column
                        ' when there is no date.
                        tbl.SubItems.Add(String.Empty)
                    End If

                    If tbl.Length2 = 100 OrElse (tbl.Identifier2.Contains("ditorialcode")) Then
                        tbl.Visible2 = False
                    End If

                    ' Info2 is decoded but not trimmed here, unlike Info1. It fills the third
                    ' column, Genre2 and the tooltip.
                    tbl.SubItems.Add(WebUtility.HtmlDecode(mat.Groups("Info2").Value))
                    tbl.Genre2 = WebUtility.HtmlDecode(mat.Groups("Info2").Value)
                    tbl.ToolTipText = WebUtility.HtmlDecode(mat.Groups("Info2").Value)

                    sender.GetEntries().Add(tbl)
                    With sender.GetRequest()
                        .ItemCount += 1UI
                    End With
                    mt += 1UI
                Next
            End If

            ' Progress carries a new array of every entry gathered so far, and it is sent only while
            ' the worker is busy and not cancelled.

            If Not (Not sender.GetRequest().IsBusy Or sender.GetRequest().CancellationPending) Then
                sender.GetRequest().ReportProgress(0, sender.GetEntries().ToArray())
            End If
        End If
    End Sub

    Private Sub OnSearchCompleted(sender As MessageReader, e As RunWorkerCompletedEventArgs)
        ' Every page counts as finished here, whatever it gave, and one at a time: pages end on
        ' several threads. Once the count reaches _retryDelay, the BatchDone handle is signalled.
        SyncLock sender.GetRequest()
            sender.GetRequest().CompletedCount += 1UI
            ' Equality means Set runs only on the completion that brings the count to _retryDelay.
            ' Later completions do not signal again.
            If sender.GetRequest().CompletedCount = _retryDelay Then
                sender.GetRequest().BatchDone.Set()
            End If
        End SyncLock
    End Sub

End Class
