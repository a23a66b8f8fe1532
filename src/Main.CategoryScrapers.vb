' Loads the entries for each channel selection through a three-step worker pattern. First, a
' DoWork routine fetches a page, a JSON feed, a database query or a node tree, and reports one
' item per ReportProgress call. Next, a progress handler appends that item to one or more AppData
' lists, and lists appended together by the same handler stay index-aligned. Last, a completion
' handler copies one list into the channel selector, but only while AppData.SelectedChannelIndex
' still matches the worker's channel number; all but ShowMatchedTitles show a placeholder item
' when nothing was collected. Each progress handler casts UserState to the exact type its DoWork
' partner reports (a string, a Tuple, a string array, an HtmlNode or a Match), so each pair must
' change together.
Imports System.ComponentModel
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Captvty.StreamProviders

Partial Public Class Main
    Inherits Form

    ''' <summary>
    ''' Runs the command built by WatStreamProvider.eld and reports the first column of each row as
    ''' a string, one ReportProgress call per row with a percentage of 0. The rows reach AppData
    ''' only through AddDatabaseEntry. GetString(0) expects a text value in that column for every
    ''' row.
    ''' </summary>
    Private Sub LoadDatabaseEntries(ByVal sender As DownloadWorker, ByVal e As DoWorkEventArgs)
        ' The nested Using blocks dispose the reader before the command, also when reading throws
        ' part way through.
        Using db_command = WatStreamProvider.eld(StringTable.aug(-352526620))
            Using db_reader = db_command.ExecuteReader
                While db_reader.Read
                    Dim currentChannel = db_reader.GetString(0)
                    sender.ReportProgress(0, currentChannel)
                End While
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Appends each reported row in arrival order; CStr matches the string that LoadDatabaseEntries
    ''' passes as UserState.
    ''' </summary>
    Private Sub AddDatabaseEntry(sender As Object, e As ProgressChangedEventArgs)
        AppData.FavoriteIds.Add(CStr(e.UserState))
    End Sub
    Private Sub ShowDatabaseEntries(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        ' The list is refilled only while AppData.SelectedChannelIndex still equals sender.GetChannelNumber().
        ' Otherwise the results are dropped and the selector is left alone, so a worker that
        ' finishes late cannot overwrite the list of a newer selection.
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.FavoriteIds.Count > 0 Then
                ' The header is inserted at index 0 of FavoriteIds itself, not only into the
                ' selector, so list and selector stay aligned: three rows give four items, with
                ' the header at index 0 selected and the rows at 1 to 3.
                AppData.FavoriteIds.Insert(0, StringTable.aug(-352526690))
                GetChannelSelector().Items.AddRange(AppData.FavoriteIds.ToArray)
                GetChannelSelector().SelectedIndex = 0
                ' Only this branch enables the selector; the placeholder branch below leaves
                ' Enabled as it was.
                GetChannelSelector().Enabled = True
            Else
                ' With no rows, a single placeholder item is shown and selected instead.
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same row-per-report scheme as LoadDatabaseEntries with a different query string; its results
    ''' land in the same FavoriteIds list.
    ''' </summary>
    Private Sub LoadDatabaseTitles(ByVal sender As DownloadWorker, ByVal e As DoWorkEventArgs)
        Using db_command = WatStreamProvider.eld(StringTable.aug(-352526638))
            Using db_reader = db_command.ExecuteReader
                While db_reader.Read
                    Dim currentChannel = db_reader.GetString(0)
                    sender.ReportProgress(0, currentChannel)
                End While
            End Using
        End Using
    End Sub
    Private Sub AddDatabaseTitle(sender As Object, e As ProgressChangedEventArgs)
        AppData.FavoriteIds.Add(CStr(e.UserState))
    End Sub
    Private Sub ShowDatabaseTitles(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.FavoriteIds.Count > 0 Then
                ' Inserting the header shifts each collected title up one place, so selector index
                ' n refers to FavoriteIds(n).
                AppData.FavoriteIds.Insert(0, StringTable.aug(-352526690))
                GetChannelSelector().Items.AddRange(AppData.FavoriteIds.ToArray)
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Third variant of the row-per-report query, again feeding FavoriteIds through its own
    ''' progress handler.
    ''' </summary>
    Private Sub LoadDatabaseUrls(ByVal sender As DownloadWorker, ByVal e As DoWorkEventArgs)
        Using db_command = WatStreamProvider.eld(StringTable.aug(-352526632))
            Using db_reader = db_command.ExecuteReader
                While db_reader.Read
                    Dim currentChannel = db_reader.GetString(0)
                    sender.ReportProgress(0, currentChannel)
                End While
            End Using
        End Using
    End Sub
    Private Sub AddDatabaseUrl(sender As Object, e As ProgressChangedEventArgs)
        AppData.FavoriteIds.Add(CStr(e.UserState))
    End Sub
    Private Sub ShowDatabaseUrls(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.FavoriteIds.Count > 0 Then
                AppData.FavoriteIds.Insert(0, StringTable.aug(-352526690))
                GetChannelSelector().Items.AddRange(AppData.FavoriteIds.ToArray)
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts from the root object from CanalPlus.GetFirstEntry and hands the worker to
    ''' CanalPlus.ParseMasterNode, which does the reporting. AddCanalPlusItem casts each report to
    ''' Tuple(Of String, String), so reports must have that shape. The path list starts empty.
    ''' </summary>
    Private Sub LoadCanalPlusTree(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim root As JObject = CanalPlus.GetFirstEntry()
        Dim paths As New List(Of String)
        CanalPlus.ParseMasterNode(sender, Nothing, root, paths)
    End Sub
    Private Sub AddCanalPlusItem(sender As Object, e As ProgressChangedEventArgs)
        Dim collimg As Tuple(Of String, String) = e.UserState
        ' Item2 is the duplicate key: a pair whose Item2 was already seen is dropped whole,
        ' otherwise both parts are appended together so RecordedTitles and ScheduledTitles stay
        ' aligned. For example (A, k1), (B, k2), (C, k1) leave only A and B.
        If Not AppData.ScheduledTitles.Contains(collimg.Item2) Then
            AppData.RecordedTitles.Add(collimg.Item1)
            AppData.ScheduledTitles.Add(collimg.Item2)
        End If
    End Sub
    Private Sub ShowCanalPlusItems(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.RecordedTitles.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.RecordedTitles.ToArray)
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            ' Unlike the database handlers, this single line selects the first item in both
            ' branches.
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Fetches one of two pages, chosen by whether channel 12 is selected, and reports a (title,
    ''' absolute link) pair for each node the list selector matches.
    ''' </summary>
    Private Sub ScrapeTitledLinks(sender As DownloadWorker, e As DoWorkEventArgs)

        Dim html As String
        If AppData.SelectedChannelIndex = 12 Then
            html = StringTable.aug(-352526650)
        Else
            html = StringTable.aug(-352528084)
        End If

        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        ' Functions.cgs returns the page body; a null or empty body means nothing is reported and
        ' the completion handler shows its placeholder.
        Dim req = Functions.cgs(html, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        If Not String.IsNullOrEmpty(req) Then
            Dim HP As New HtmlAgilityPack.HtmlDocument
            HP.LoadHtml(req)
            Dim chColl = HP.DocumentNode.SelectNodes(StringTable.aug(-352528007))
            ' A page with no matching nodes ends the work with nothing reported instead of failing
            ' in the loop.
            If chColl Is Nothing Then Return
            For Each node As HtmlNode In chColl
                Dim chl As String = node.SelectSingleNode(StringTable.aug(-352528055)).InnerText
                ' Each occurrence of one fixed substring in the title is replaced with another
                ' before the title is stored.
                chl = chl.Replace(StringTable.aug(-352527937), StringTable.aug(-352527979))
                Dim link As String = node.SelectSingleNode(StringTable.aug(-352583616)).GetAttributeValue(StringTable.aug(-352527887), String.Empty)
                ' Resolving against the page address turns a relative href into an absolute one
                ' and leaves an absolute href unchanged; a missing href yields String.Empty, which
                ' resolves to the page address itself.
                link = New Uri(New Uri(html), link).ToString()
                Dim col As New Tuple(Of String, String)(chl, link)
                sender.ReportProgress(0, col)
            Next
        End If
    End Sub
    Private Sub AddTitledLink(ByVal sender As Object, e As ProgressChangedEventArgs)
        Dim collimg As Tuple(Of String, String) = e.UserState
        AppData.StreamPairs.Add(collimg)
    End Sub
    Private Sub ShowTitledLinks(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.StreamPairs.Count > 0 Then
                ' Tuples compare by Item1 and then Item2, so (B, x), (A, z), (A, y) sort to (A,
                ' y), (A, z), (B, x). Sorting StreamPairs in place keeps its order equal to the
                ' selector's, so selector index n refers to StreamPairs(n).
                AppData.StreamPairs.Sort()
                ' Replacing with Nothing removes the fixed substring from the displayed text only;
                ' StreamPairs keeps the full Item1.
                GetChannelSelector().Items.AddRange(AppData.StreamPairs.Select(Function(pair) pair.Item1.Replace(StringTable.aug(-352583569), Nothing)).ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Scrapes in two levels: the listing page gives a title and a relative address per node, then
    ''' each item page is fetched in turn, one request per node, and a link node on it supplies the
    ''' final address.
    ''' </summary>
    Private Sub ScrapeLinkedTitles(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim html As String = StringTable.aug(-352527876)
        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        Dim req = Functions.cgs(html, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(req) Then
            Dim HP As New HtmlAgilityPack.HtmlDocument
            HP.LoadHtml(req)
            Dim id_code = HP.DocumentNode.SelectNodes(StringTable.aug(-352527934))
            If id_code Is Nothing Then Return
            For Each node As HtmlNode In id_code
                ' The title comes from an attribute of a child node rather than from its text; a
                ' missing attribute gives an empty title.
                Dim chtitles = node.SelectSingleNode(StringTable.aug(-352528264)).GetAttributeValue(StringTable.aug(-352528313), String.Empty)
                ' Decodes entities such as "&amp;" to "&" so the shown title matches the page
                ' text.
                chtitles = WebUtility.HtmlDecode(chtitles)
                Dim Cid = node.SelectSingleNode(StringTable.aug(-352528207)).GetAttributeValue(StringTable.aug(-352528225), String.Empty)
                ' Both the item page and the link found on it are resolved against the listing
                ' page's address, not the item page's.
                Dim pageUrl As String = New Uri(New Uri(StringTable.aug(-352527876)), Cid).ToString()
                ' Reset before each request so every item's fetch starts with no cookies or
                ' location, whatever the previous call left in them.
                cookies = Nothing
                location = Nothing
                req = Functions.cgs(pageUrl, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                Dim page As New HtmlAgilityPack.HtmlDocument
                page.LoadHtml(req)
                Dim linkNode = page.DocumentNode.SelectSingleNode(StringTable.aug(-352528245))
                ' Items whose page has no link node are skipped, so the result can be shorter than
                ' the listing.
                If linkNode IsNot Nothing Then
                    pageUrl = linkNode.GetAttributeValue(StringTable.aug(-352527887), String.Empty)
                    pageUrl = New Uri(New Uri(StringTable.aug(-352527876)), pageUrl).ToString()
                    Dim tup As New Tuple(Of String, String)(chtitles, pageUrl)
                    sender.ReportProgress(0, tup)
                End If
            Next
        End If
    End Sub
    Private Sub AddLinkedTitle(sender As Object, e As ProgressChangedEventArgs)
        Dim collimg As Tuple(Of String, String) = e.UserState
        AppData.CredentialPairs.Add(collimg)
    End Sub
    Private Sub ShowLinkedTitles(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.CredentialPairs.Count > 0 Then
                ' Sorting by Item1 then Item2 keeps CredentialPairs in the same order as the
                ' displayed titles, so positions match.
                AppData.CredentialPairs.Sort()
                GetChannelSelector().Items.AddRange(AppData.CredentialPairs.Select(Function(pair) pair.Item1).ToArray)
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Fetches the page at AppData.AuthScheme with 60000 in the timeout-position argument, where
    ''' the other fetches pass 0, and reports each matched node itself rather than extracted text.
    ''' </summary>
    Private Sub ScrapeNonZeroNodes(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        Dim req = Functions.cgs(AppData.AuthScheme, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 60000, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(req) Then Return
        Dim document = New HtmlAgilityPack.HtmlDocument()
        document.LoadHtml(req)
        Dim idents = document.DocumentNode.SelectNodes(StringTable.aug(-352528179))
        If idents Is Nothing Then Return
        For Each n As HtmlNode In idents
            ' The attribute string is converted to a number for the comparison, so "0" and "0.0"
            ' are both skipped and "7" is reported; a non-numeric value cannot be converted and
            ' raises an exception.
            If n.Attributes(StringTable.aug(-352527591)).Value <> 0 Then
                sender.ReportProgress(0, n)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads the label from the node's next sibling, not from the node, and appends label and id
    ''' together so SeenIds and QueuedIds stay index-aligned.
    ''' </summary>
    Private Sub AddNodeEntry(sender As Object, e As ProgressChangedEventArgs)
        Dim n As HtmlNode = e.UserState
        Dim id As String = n.Attributes(StringTable.aug(-352527591)).Value
        Dim Lt() As Char = n.NextSibling.InnerText.ToLower.ToCharArray
        ' The whole label is lower-cased and then only its first character capitalised, so "NEWS
        ' TODAY" becomes "News today"; the sibling text must be non-empty because index 0 is
        ' written directly.
        Lt(0) = Char.ToUpper(Lt(0))
        AppData.SeenIds.Add(New String(Lt))
        AppData.QueuedIds.Add(id)
    End Sub
    Private Sub ShowNodeEntries(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.SeenIds.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.SeenIds.ToArray)
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The first match of an outer pattern cuts out one region of the page and the inner pattern
    ''' runs over that region only; if the outer pattern fails, its Value is an empty string and
    ''' nothing is reported.
    ''' </summary>
    Private Sub MatchPageEntries(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim html As String = StringTable.aug(-352527611)
        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        Dim req = Functions.cgs(html, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(req) Then
            Dim mCollection = Regex.Matches(Regex.Match(req, StringTable.aug(-352527527), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Value, StringTable.aug(-352527443), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            For Each m As Match In mCollection
                sender.ReportProgress(0, m)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Splits each match into three aligned lists: group 1 to IncludedIds, group 2 trimmed and with
    ''' one substring replaced to ExcludedIds, group 3 converted to Integer in NumericIds. CInt
    ''' throws for a group 3 that is not numeric or exceeds the Integer range, such as "3000000000".
    ''' </summary>
    Private Sub AddMatchedEntry(sender As Object, e As ProgressChangedEventArgs)

        Dim matchWrap As Match = e.UserState

        AppData.IncludedIds.Add(matchWrap.Groups(1).Value)

        AppData.ExcludedIds.Add(matchWrap.Groups(2).Value.Trim.Replace(StringTable.aug(-352527385), StringTable.aug(-352551658)))

        AppData.NumericIds.Add(CInt(matchWrap.Groups(3).Value))

    End Sub
    Private Sub ShowMatchedEntries(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            ' Emptiness is tested on IncludedIds but ExcludedIds is displayed; AddMatchedEntry
            ' appends to both together, so their counts match.
            If AppData.IncludedIds.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.ExcludedIds.ToArray)
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes two requests. A value in the first JSON reply is stored in AppData.LastError and
    ''' placed between the base address and a fixed suffix, so base B, value v and suffix S give
    ''' BvS. The second reply holds the collection that is filtered and reported.
    ''' </summary>
    Private Sub FetchJsonPairs(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim html As String = StringTable.aug(-352527395)
        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        Dim req = Functions.cgs(html, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(req) Then
            Dim jsChannels As JObject = JsonConvert.DeserializeObject(req)
            AppData.LastError = CStr(jsChannels(StringTable.aug(-352527854))(StringTable.aug(-352527844)))
            Dim listUrl As String = StringTable.aug(-352527395) & AppData.LastError & StringTable.aug(-352527864)
            cookies = Nothing
            location = Nothing
            req = Functions.cgs(listUrl, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            If Not String.IsNullOrEmpty(req) Then
                jsChannels = JsonConvert.DeserializeObject(req)
                Dim jsChColl As JToken = jsChannels(StringTable.aug(-352527745))(StringTable.aug(-352527766))
                ' Only items whose chosen field, read with CStr, equals a fixed string pass; each
                ' element must be a JSON object because the lambda parameter is typed JObject.
                ' ToList collects the filtered items before any is reported.
                For Each tChannel As JObject In jsChColl.Where(Function(item As JObject) CStr(item(StringTable.aug(-352572868))) = StringTable.aug(-352583593)).ToList()
                    ' Each report is a two-element array whose order, field for index 0 then field
                    ' for index 1, AddJsonPair depends on.
                    Dim col As String() = New String() {tChannel(StringTable.aug(-352583508)).ToString(), tChannel(StringTable.aug(-352572656)).ToString()}
                    sender.ReportProgress(0, col)
                Next
            End If
        End If
    End Sub
    Private Sub AddJsonPair(sender As Object, e As ProgressChangedEventArgs)

        Dim collimg As String() = e.UserState
        ' Index 0 goes to RetryIds and index 1 to FailedIds in the same position, and FailedIds
        ' holds the text the selector shows.
        AppData.RetryIds.Add(collimg(0))
        AppData.FailedIds.Add(collimg(1))

    End Sub
    Private Sub ShowJsonPairs(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            ' RetryIds is only counted here; the selector shows FailedIds.
            If AppData.RetryIds.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.FailedIds.ToArray)
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same two-request scheme and filter as FetchJsonPairs with a different base address; the
    ''' first reply's value is kept in AppData.PendingCacheKey and the reports feed AddJsonPairAlt.
    ''' </summary>
    Private Sub FetchJsonPairsAlt(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim html As String = StringTable.aug(-352527786)
        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        Dim req = Functions.cgs(html, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(req) Then
            Dim jsChannels As JObject = JsonConvert.DeserializeObject(req)
            AppData.PendingCacheKey = CStr(jsChannels(StringTable.aug(-352527854))(StringTable.aug(-352527844)))
            Dim listUrl As String = StringTable.aug(-352527786) & AppData.PendingCacheKey & StringTable.aug(-352527864)
            cookies = Nothing
            location = Nothing
            req = Functions.cgs(listUrl, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            If Not String.IsNullOrEmpty(req) Then
                jsChannels = JsonConvert.DeserializeObject(req)
                Dim jsChColl As JToken = jsChannels(StringTable.aug(-352527745))(StringTable.aug(-352527766))
                For Each tChannel As JObject In jsChColl.Where(Function(item As JObject) CStr(item(StringTable.aug(-352572868))) = StringTable.aug(-352583593)).ToList()
                    Dim col As String() = New String() {tChannel(StringTable.aug(-352583508)).ToString(), tChannel(StringTable.aug(-352572656)).ToString()}
                    sender.ReportProgress(0, col)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Index 0 goes to SkippedIds and index 1 to ExpiredIds, the list ShowJsonPairsAlt displays.
    ''' </summary>
    Private Sub AddJsonPairAlt(sender As Object, e As ProgressChangedEventArgs)
        Dim img As String() = e.UserState
        AppData.SkippedIds.Add(img(0))
        AppData.ExpiredIds.Add(img(1))
    End Sub
    Private Sub ShowJsonPairsAlt(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.SkippedIds.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.ExpiredIds.ToArray)
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs one pattern over the whole page, without MatchPageEntries' region step and with default
    ''' case-sensitive options, and reports each Match unchanged.
    ''' </summary>
    Private Sub MatchSimpleEntries(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim html As String = StringTable.aug(-352527703)
        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        Dim req = Functions.cgs(html, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(req) Then
            Dim mCollection = Regex.Matches(req, StringTable.aug(-352527732))

            For Each m As Match In mCollection
                sender.ReportProgress(0, m)

            Next
        End If
    End Sub
    ''' <summary>
    ''' Group 2 goes to AcceptHeaders, which ShowMatchedTitles displays, and group 1 to
    ''' UserAgentHeaders at the same position.
    ''' </summary>
    Private Sub AddSimpleMatch(sender As Object, e As ProgressChangedEventArgs)
        Dim matchWrap As Match = e.UserState
        AppData.AcceptHeaders.Add(matchWrap.Groups(2).Value)

        AppData.UserAgentHeaders.Add(matchWrap.Groups(1).Value)

    End Sub
    ''' <summary>
    ''' Takes sender as Object and casts it with DirectCast, so it must be raised by a
    ''' DownloadWorker. It adds no placeholder and sets no selected index, so an empty result leaves
    ''' the selector with no items.
    ''' </summary>
    Private Sub ShowMatchedTitles(sender As Object, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = DirectCast(sender, DownloadWorker).GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            GetChannelSelector().Items.AddRange(AppData.AcceptHeaders.ToArray)
            GetChannelSelector().Enabled = True
        End If
    End Sub

    Private Sub HandleEmptyWork(sender As DownloadWorker, e As DoWorkEventArgs)

    End Sub
    ''' <summary>
    ''' Group 2 goes to BookmarkIds, group 3 to HistoryIds, and group 1, parsed as UInteger, to
    ''' UnsignedIds. UInteger.Parse accepts "42" but throws for "-1", for non-digits and for values
    ''' above 4294967295.
    ''' </summary>
    Private Sub AddParsedEntry(sender As Object, e As ProgressChangedEventArgs)
        Dim collimg As Match = e.UserState

        AppData.BookmarkIds.Add(collimg.Groups(2).Value)
        AppData.HistoryIds.Add(collimg.Groups(3).Value)
        AppData.UnsignedIds.Add(UInteger.Parse(collimg.Groups(1).Value))
    End Sub
    Private Sub ShowSimpleMatches(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            ' HistoryIds decides whether there are entries while BookmarkIds supplies the
            ' displayed text; AddParsedEntry appends to both together.
            If AppData.HistoryIds.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.BookmarkIds.ToArray)
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the address by appending a fixed path to AppData.DeviceOs, then reports a (trimmed,
    ''' entity-decoded text, formatted id) pair for each matched node.
    ''' </summary>
    Private Sub FetchSectionLinks(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim html As String = AppData.DeviceOs & StringTable.aug(-352527675)
        Dim cookies As CookieContainer = Nothing
        Dim location As String = Nothing
        Dim req = Functions.cgs(html, cookies, Nothing, Nothing, Nothing, location, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(req) Then
            Dim HP As New HtmlAgilityPack.HtmlDocument
            HP.LoadHtml(req)
            Dim id_code = HP.DocumentNode.SelectNodes(StringTable.aug(-352529118))
            ' A null result and an empty collection both end the work with nothing reported.
            If id_code IsNot Nothing AndAlso Not id_code.Count = 0 Then
                For Each node As HtmlNode In id_code
                    Dim chtitles = node.InnerText.Trim()
                    chtitles = WebUtility.HtmlDecode(chtitles)
                    Dim Cid = node.SelectSingleNode(StringTable.aug(-352529043)).GetAttributeValue(StringTable.aug(-352527591), String.Empty)
                    ' String.Format puts the attribute value wherever the template has {0}; a
                    ' missing attribute gives String.Empty, leaving that slot empty.
                    Cid = String.Format(StringTable.aug(-352529057), Cid)
                    sender.ReportProgress(0, New Tuple(Of String, String)(chtitles, Cid))
                Next
            End If
        End If
    End Sub

End Class
