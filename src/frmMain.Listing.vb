' Builds the program list for one channel by dispatching on the worker's task type to a per-source
' scraper that downloads listings as JSON, as HTML matched with regular expressions, as XML read
' through XPath, or through AMF messages posted with WebClient. Each scraper turns its entries
' into ProgramItem objects, mostly with a title, a capitalised date and a description as
' sub-items, and passes each one to e.ReportProgress(0, item) before incrementing e.ItemCount, so
' items arrive in the order they are built. Most loops test e.IsBusy and e.CancellationPending
' between entries and return as soon as either says to stop. Tasks 68, 52 and 100 build nothing
' themselves: they start PageWorker instances in batches of BatchSize pages and block on
' e.BatchDone before each next batch. Addresses, paths, patterns and category tables come from
' Globals, and the task 6 scraper caches the API addresses it discovers back into Globals for
' later calls.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.XPath
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e supplies the task type, the sub-source index and settings such as BaseUrl and UseProxy,
    ''' and it receives the Address, the counters and the progress reports. The method uses
    ''' Me.Invoke to show messages, so it is expected to run off the UI thread. An empty download,
    ''' an Exit Sub, an Exit Select or an exhausted loop all end the listing the same way: the
    ''' method returns, and the items already reported stay reported. args is not read.
    ''' </summary>
    Private Sub LoadPrograms(ByVal e As ChannelWorker, ByVal args As DoWorkEventArgs)

        ' These locals live for the whole call, but only one Case branch runs per call. Each
        ' branch therefore starts with them at their defaults: lastOffset is 0 for task 13 and
        ' page is 0 for task 21.
        Dim lastOffset As Integer
        Dim page As Integer
        Dim dayOffset As Integer
        Dim pageWorker As PageWorker
        ' taskType selects the scraper branch, and sourceId selects the sub-source inside it. As
        ' the branches for tasks 1, 8, 17 and 101 show, a sourceId of 0 usually means all
        ' sub-sources or the widest listing of that task.
        Dim taskType As UInteger = e.TaskType
        Dim sourceId As UInteger = e.SourceId
        Dim html As String = Nothing
        Dim dateText As String = Nothing
        Dim summary As String = Nothing
        Dim title As String = Nothing

        Select Case taskType

            ' Tasks 1, 10, 11 and 20 share one JSON API. They differ only in the Address recorded
            ' on the worker and in the language segment put into the request URLs. Task 20 keeps
            ' the initial language string.
            Case 1, 10, 11, 20

                Dim language As String = StringPool.Get(-339652073)
                If taskType = 1 Then
                    e.Address = Globals.Task1Address
                    language = StringPool.Get(-339652092)
                ElseIf taskType = 10 Then
                    e.Address = Globals.Task10Address
                    language = StringPool.Get(-339652043)
                ElseIf taskType = 11 Then
                    e.Address = Globals.Task11Address
                    language = StringPool.Get(-339652062)
                Else
                    e.Address = Globals.Task20Address
                End If

                ' The category list is requested once. An empty or failed response ends the call
                ' with nothing reported. The response is cast to JArray, so any top-level shape
                ' other than an array fails the cast.
                html = WebHelper.Download(String.Concat(StringPool.Get(-339651885), language, StringPool.Get(-339651903)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub

                Dim categories As JArray = CType(JsonConvert.DeserializeObject(html), JArray)

                For Each category As JObject In categories
                    ' With sourceId 0 every category is walked. Otherwise only the category whose
                    ' pooled field equals Task1Categories(sourceId) is walked, so a table entry
                    ' that matches no category yields no items.
                    If sourceId > 0 AndAlso category(StringPool.Get(-339651857)).ToString() <> Globals.Task1Categories(CInt(sourceId)) Then Continue For

                    Dim categoryId As String = category(StringPool.Get(-339651264)).ToString()
                    Dim categoryLabel As String = category(StringPool.Get(-339651938)).ToString()
                    ' seenIds is reset for each category and covers all three kinds and both
                    ' pages. A video listed under several kinds in the same category is therefore
                    ' reported once, while the same video under two categories is reported twice.
                    Dim seenIds As New List(Of Integer)

                    ' Each category is queried for three kinds of listing. Each kind is a pooled
                    ' string inserted into the page URL format.
                    For Each kind As String In {StringPool.Get(-339651914), StringPool.Get(-339651907), StringPool.Get(-339651933)}
                        ' The page loop counts down from 1 to 0, so page 1 is requested before
                        ' page 0. When sourceId is 0, the Exit For at the end of the loop stops
                        ' after page 1, which keeps the all-categories run to one page per kind.
                        For pageIndex As Integer = 1 To 0 Step -1
                            ' String.Format fills the pooled template with language, kind,
                            ' category id and page index, in that order. These requests pass False
                            ' in the slot where the category request passes e.UseProxy. An empty
                            ' page only skips that page; it does not end the run.
                            html = WebHelper.Download(String.Format(StringPool.Get(-339628716), language, kind, categoryId, pageIndex), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                            If String.IsNullOrEmpty(html) Then Continue For

                            Dim videos As JArray = CType(JsonConvert.DeserializeObject(html), JArray)
                            For Each video As JObject In videos
                                ' VB Or does not short-circuit, so both operands are evaluated.
                                ' The method returns when the worker is no longer busy or a cancel
                                ' was requested. The same test guards most item loops in this
                                ' method.
                                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                ' The id field is converted with CInt for both the check and the
                                ' add. List.Contains scans linearly, so the cost of this check
                                ' grows with the number of videos already seen in the category.
                                If seenIds.Contains(CInt(video(StringPool.Get(-339651264)))) Then Continue For
                                seenIds.Add(CInt(video(StringPool.Get(-339651264))))

                                Dim hasFirstDate As Boolean = True
                                Dim firstDate As Date = Nothing
                                ' Value(Of Date) throws when the first-broadcast field is missing
                                ' or not convertible. In that case hasFirstDate records the
                                ' failure and the item is still built.
                                Try
                                    firstDate = video.Value(Of Date)(StringPool.Get(-339628694))
                                Catch
                                    hasFirstDate = False
                                End Try
                                Dim publishDate As Date = video.Value(Of Date)(StringPool.Get(-339628798))
                                Dim dateKind As String = video(StringPool.Get(-339628740)).ToString()
                                ' The first-broadcast date is used only when the kind field equals
                                ' a pooled value and that date was read successfully. Every other
                                ' combination falls back to the publish date.
                                Dim broadcastDate As Date = If(dateKind = StringPool.Get(-339628767) AndAlso hasFirstDate, firstDate, publishDate)
                                ' Random.Next(60) returns 0 to 59, so each AirDate gains up to 59
                                ' extra seconds. Two videos with the same timestamp therefore
                                ' usually end up with different AirDate values.
                                broadcastDate = broadcastDate.AddSeconds(New Random().Next(60))

                                ' Text holds the category name. Title is that name, a pooled
                                ' separator, and the video title with a pooled pattern removed.
                                ' ImageUrl is taken from the first element of an image array. When
                                ' the link field is absent, Url is assembled from Task1Address,
                                ' two pooled pieces and the video id. Order is ItemCount times
                                ' 100, so the fourth item reported gets 300.
                                Dim item As New ProgramItem With {
                                    .BaseUrl = e.BaseUrl,
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .Text = category(StringPool.Get(-339628759)).ToString(),
                                    .Title = String.Concat(.Text, StringPool.Get(-339651619), Regex.Replace(video(StringPool.Get(-339628759)).ToString(), StringPool.Get(-339628602), String.Empty)),
                                    .ImageUrl = video(StringPool.Get(-339628557))(0)(StringPool.Get(-339651595)).ToString(),
                                    .Description = video(StringPool.Get(-339628572)).ToString(),
                                    .AirDate = broadcastDate,
                                    .Url = If(video(StringPool.Get(-339628652)) Is Nothing, String.Concat(Globals.Task1Address, StringPool.Get(-339628665), video(StringPool.Get(-339651264)).ToString(), StringPool.Get(-339628660)), video(StringPool.Get(-339628652)).ToString()),
                                    .Id = video(StringPool.Get(-339628624)).ToString(),
                                    .Duration = TimeSpan.FromSeconds(CDbl(video(StringPool.Get(-339628636)))),
                                    .IsNew = False,
                                    .Order = e.ItemCount * 100}

                                ' The long date text is turned into a Char array so that only its
                                ' first character is upper-cased; some cultures write day names in
                                ' lower case. The array is then rebuilt into a string. Most
                                ' branches below repeat this capitalisation step.
                                Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                ' Three sub-items are added: the category, the capitalised date,
                                ' and the video title cleaned with the same pooled pattern used
                                ' for Title.
                                item.SubItems.AddRange({item.Text, New String(dateChars), Regex.Replace(video(StringPool.Get(-339628759)).ToString(), StringPool.Get(-339628602), String.Empty)})

                                ' Every item is reported with progress 0. ItemCount is incremented
                                ' only after the report, so the Order computed above is based on
                                ' the count before this item.
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            Next
                            ' This Exit For leaves only the page loop. The kind loop continues
                            ' with the next kind.
                            If sourceId = 0 Then Exit For
                        Next
                    Next
                Next

            ' Tasks 2, 3, 5, 14, 19 and 51 share an HTML scraper driven by Task2Pattern. sourceId
            ' 0 to 10 build a listing URL from BaseUrl. Higher ids reach special cases for tasks 3
            ' and 5 only.
            Case 2, 3, 5, 14, 19, 51

                Select Case sourceId
                    Case 0 To 10
                        e.Address = Globals.Task2Address
                        Dim url As String = String.Concat(e.BaseUrl, StringPool.Get(-339628969))
                        ' sourceId 0 appends a fixed pooled segment. sourceId 1 to 10 append a
                        ' pooled separator and Task2Paths(sourceId). A shared pooled segment and a
                        ' per-task suffix follow. For example, task 14 with sourceId 2 produces a
                        ' URL ending in Task2Paths(2), the shared segment and the suffix for 14.
                        If sourceId = 0 Then
                            url &= StringPool.Get(-339628979)
                        Else
                            url = String.Concat(url, StringPool.Get(-339628932), Globals.Task2Paths(CInt(sourceId)))
                        End If
                        url &= StringPool.Get(-339628948)
                        Select Case taskType
                            Case 2 : url &= StringPool.Get(-339629041)
                            Case 3 : url &= StringPool.Get(-339629007)
                            Case 5 : url &= StringPool.Get(-339629021)
                            Case 14 : url &= StringPool.Get(-339628843)
                            Case 19 : url &= StringPool.Get(-339628857)
                            Case 51 : url &= StringPool.Get(-339628855)
                        End Select

                        html = WebHelper.Download(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        ' Only a Nothing result ends the call here. An empty string passes through
                        ' and produces no matches.
                        If html Is Nothing Then Exit Sub
                        ' ExplicitCapture makes only named groups capture, so the fields are read
                        ' below by their pooled group names. Singleline lets a single entry span
                        ' several lines.
                        Dim matches As MatchCollection = Regex.Matches(html, Globals.Task2Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)

                        For Each match As Match In matches
                            ' Exit Select leaves the inner Select Case sourceId. Cancelling
                            ' therefore ends this branch, and the method returns after the outer
                            ' Select.
                            If Not e.IsBusy Or e.CancellationPending Then Exit Select
                            Dim parsedDate As Date
                            ' The date text is the concatenation of two named groups, tried
                            ' against two exact pooled formats. The Boolean result is ignored. On
                            ' failure parsedDate is Date.MinValue, and that value is still
                            ' formatted into the date column.
                            Date.TryParseExact(String.Concat(match.Groups(StringPool.Get(-339651589)).Value, match.Groups(StringPool.Get(-339628805)).Value), {StringPool.Get(-339628818), StringPool.Get(-339628902)}, WebHelper.Culture, DateTimeStyles.AssumeLocal, parsedDate)

                            ' Url is taken exactly as captured. InfoUrl joins a pooled prefix with
                            ' a different captured group. Title is trimmed and HTML-decoded, while
                            ' Description is only trimmed.
                            Dim item As New ProgramItem With {
                                .ChannelId = CUInt(Globals.ItemGroup),
                                .BaseUrl = e.BaseUrl,
                                .Title = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339650895)).Value.Trim()),
                                .Url = match.Groups(StringPool.Get(-339651595)).Value,
                                .InfoUrl = String.Concat(StringPool.Get(-339628919), match.Groups(StringPool.Get(-339628205)).Value),
                                .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value,
                                .AirDate = parsedDate,
                                .Description = match.Groups(StringPool.Get(-339628221)).Value.Trim(),
                                .Id = match.Groups(StringPool.Get(-339628171)).Value}

                            dateText = parsedDate.ToString(LongDateFormat, WebHelper.Culture)
                            Dim dateChars As Char() = dateText.ToCharArray()
                            dateChars(0) = Char.ToUpper(dateChars(0))
                            item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                            ' Text is set after the sub-items are added. In this branch Text
                            ' equals the decoded title.
                            item.Text = item.Title
                            e.ReportProgress(0, item)
                            e.ItemCount += 1
                        Next

                    ' A sourceId above 10 is handled only for task 3 (any id) and for task 5 with
                    ' sourceId 11. Every other combination falls through and reports nothing.
                    Case Else
                        If taskType = 3 Then
                            e.Address = Globals.Task2Address
                            ' sourceId 11 maps to Task3Paths(0), 12 to Task3Paths(1), and so on.
                            ' The UInteger subtraction cannot go below zero here, because this
                            ' branch is reached only for ids above 10.
                            html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339628185), Globals.Task3Paths(CInt(sourceId - 11))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                            If html Is Nothing Then Exit Sub
                            Dim matches As MatchCollection = Regex.Matches(html, Globals.Task2Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)

                            ' This loop parses exactly like the loop for ids 0 to 10. A change to
                            ' one copy needs the same change in the other.
                            For Each match As Match In matches
                                If Not e.IsBusy Or e.CancellationPending Then Exit Select
                                Dim parsedDate As Date
                                Date.TryParseExact(String.Concat(match.Groups(StringPool.Get(-339651589)).Value, match.Groups(StringPool.Get(-339628805)).Value), {StringPool.Get(-339628818), StringPool.Get(-339628902)}, WebHelper.Culture, DateTimeStyles.AssumeLocal, parsedDate)

                                Dim item As New ProgramItem With {
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .BaseUrl = e.BaseUrl,
                                    .Title = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339650895)).Value.Trim()),
                                    .Url = match.Groups(StringPool.Get(-339651595)).Value,
                                    .InfoUrl = String.Concat(StringPool.Get(-339628919), match.Groups(StringPool.Get(-339628205)).Value),
                                    .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value,
                                    .AirDate = parsedDate,
                                    .Description = match.Groups(StringPool.Get(-339628221)).Value.Trim(),
                                    .Id = match.Groups(StringPool.Get(-339628171)).Value}

                                dateText = parsedDate.ToString(LongDateFormat, WebHelper.Culture)
                                Dim dateChars As Char() = dateText.ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                                item.Text = item.Title
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            Next

                        ElseIf taskType = 5 AndAlso sourceId = 11 Then
                            ' Task 5 with sourceId 11 reads one fixed pooled page whose data is
                            ' embedded in the HTML as JSON text.
                            html = WebHelper.Download(StringPool.Get(-339628244), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                            If String.IsNullOrEmpty(html) Then Exit Sub

                            Dim items As JArray
                            Try
                                ' Group 1 of a pooled pattern holds the JSON text. One nested
                                ' field of its root is itself a JSON string, so it is deserialised
                                ' a second time before the item array is taken. Any failure in
                                ' this chain leaves through Exit Select with nothing reported.
                                Dim json As String = Regex.Match(html, StringPool.Get(-339628085)).Groups(1).Value
                                Dim root As JObject = CType(JsonConvert.DeserializeObject(json), JObject)
                                Dim data As JObject = CType(JsonConvert.DeserializeObject(CStr(root(StringPool.Get(-339628138))(StringPool.Get(-339628148)))), JObject)
                                items = CType(data(StringPool.Get(-339628112)), JArray)
                            Catch
                                Exit Select
                            End Try

                            ' An empty array ends the call explicitly.
                            If items.Count = 0 Then Exit Sub

                            For Each video As JObject In items
                                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                ' Id is the last slash-separated segment of the link field; a link
                                ' ending "/a/b/123" gives "123". Url puts a pooled base before the
                                ' raw link. HasTime is False, which matches the short date used
                                ' for the column.
                                Dim item As New ProgramItem With {
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .Title = CStr(video(StringPool.Get(-339651736))),
                                    .ImageUrl = CStr(video(StringPool.Get(-339628127))),
                                    .Description = CStr(video(StringPool.Get(-339628459))),
                                    .Url = String.Concat(StringPool.Get(-339628476), video(StringPool.Get(-339651595)).ToString()),
                                    .HasTime = False,
                                    .Id = video(StringPool.Get(-339651595)).ToString().Split("/"c).Last()}
                                Try
                                    ' A missing or unparsable date is swallowed. AirDate keeps the
                                    ' value the new ProgramItem started with, and that value is
                                    ' still formatted.
                                    item.AirDate = Date.Parse(CStr(video(StringPool.Get(-339628205))), WebHelper.Culture)
                                Catch ex As Exception
                                End Try
                                dateText = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture)
                                Dim dateChars As Char() = dateText.ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                                item.ToolTipText = item.Title
                                item.Text = item.SubItems(1).Text
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            Next
                        End If
                End Select

            ' Task 4 walks two levels of XML. The first level is a list of shows for one id. The
            ' second is each show's own feed of videos.
            Case 4

                e.Address = Globals.Task4Address
                Dim currentId As UInteger
                ' When Task4Ids is empty, every sourceId uses id 105. Otherwise sourceId indexes
                ' the table.
                If Globals.Task4Ids.Count = 0 Then
                    currentId = 105
                Else
                    currentId = Globals.Task4Ids(CInt(sourceId))
                End If
                ' seenIds covers all shows, so a video that appears in several shows is reported
                ' only under the first one.
                Dim seenIds As New List(Of Integer)

                Try
                    ' XPathDocument loads the XML directly from the URL instead of going through
                    ' WebHelper. e.UseProxy and the helper's other settings therefore do not apply
                    ' to these requests.
                    Dim document As New XPathDocument(String.Concat(e.BaseUrl, StringPool.Get(-339628424), CStr(currentId)))
                    Dim navigator As XPathNavigator = document.CreateNavigator()
                    Dim shows As XPathNodeIterator = navigator.Select(StringPool.Get(-339628519))

                    While shows.MoveNext()
                        ' The first node matched by the pooled link expression supplies the path
                        ' of the show's own feed.
                        Dim links As XPathNodeIterator = shows.Current.Select(StringPool.Get(-339651552))
                        links.MoveNext()
                        ' The inner Try isolates each show. A failing show produces an error
                        ' message through Invoke, and the loop moves on to the next show. A
                        ' failure while loading the show list reaches the outer Catch and ends the
                        ' branch.
                        Try
                            Dim showDocument As New XPathDocument(String.Concat(e.BaseUrl, StringPool.Get(-339628535), links.Current.Value))
                            Dim showNavigator As XPathNavigator = showDocument.CreateNavigator()
                            Dim videos As XPathNodeIterator = showNavigator.Select(StringPool.Get(-339628335))

                            While videos.MoveNext()
                                ' From here on, currentId holds each video's id. It no longer
                                ' holds the show-list id it was loaded with.
                                currentId = CUInt(videos.Current.SelectSingleNode(StringPool.Get(-339651552)).ValueAsInt)
                                If Not seenIds.Contains(CInt(currentId)) Then
                                    seenIds.Add(CInt(currentId))
                                    title = videos.Current.SelectSingleNode(StringPool.Get(-339628339)).Value
                                    Dim subtitle As String = videos.Current.SelectSingleNode(StringPool.Get(-339628317)).Value.Trim()
                                    ' A non-empty trimmed subtitle is appended between two pooled
                                    ' strings. An empty subtitle appends Nothing, which leaves the
                                    ' title unchanged.
                                    title &= If(Not String.IsNullOrEmpty(subtitle), String.Concat(StringPool.Get(-339664961), subtitle, StringPool.Get(-339661508)), Nothing)
                                    ' A pooled string is inserted at index 10 of the date node's
                                    ' text before parsing. Text shorter than 10 characters makes
                                    ' Insert throw. The inner Catch then shows an error, and the
                                    ' rest of that show's videos are abandoned.
                                    dateText = videos.Current.SelectSingleNode(StringPool.Get(-339628414)).Value.Insert(10, StringPool.Get(-339641650))
                                    ' Text matching a shared pooled pattern is removed from the
                                    ' summary. The same pattern cleans summaries, titles and
                                    ' descriptions in several branches of this file.
                                    summary = Regex.Replace(videos.Current.SelectSingleNode(StringPool.Get(-339628358)).Value, StringPool.Get(-339629742), String.Empty)

                                    Dim mediaUrl As String = Nothing
                                    ' The four pooled quality suffixes are tried in order, and the
                                    ' first non-empty value wins. A missing node makes
                                    ' SelectSingleNode return Nothing, so .Value throws; the empty
                                    ' Catch then moves on to the next suffix. If no suffix
                                    ' matches, MediaUrl stays Nothing.
                                    For Each quality As String In {StringPool.Get(-339629756), StringPool.Get(-339629750), StringPool.Get(-339629709), StringPool.Get(-339629728)}
                                        Try
                                            mediaUrl = videos.Current.SelectSingleNode(String.Concat(StringPool.Get(-339629808), quality)).Value
                                            If Not String.IsNullOrEmpty(mediaUrl) Then Exit For
                                        Catch
                                        End Try
                                    Next

                                    Dim item As New ProgramItem With {
                                        .Text = title,
                                        .ChannelId = CUInt(Globals.ItemGroup),
                                        .Title = title,
                                        .Description = summary,
                                        .Id = CStr(currentId),
                                        .Url = String.Concat(StringPool.Get(-339629812), CStr(currentId)),
                                        .ImageUrl = videos.Current.SelectSingleNode(StringPool.Get(-339629784)).Value,
                                        .MediaUrl = mediaUrl}
                                    Try
                                        ' If the parse fails, AirDate keeps its initial value, and
                                        ' that value is still formatted as the date column.
                                        item.AirDate = Date.Parse(dateText, WebHelper.Culture)
                                    Catch ex As Exception
                                    End Try
                                    Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                                    dateChars(0) = Char.ToUpper(dateChars(0))
                                    item.SubItems.AddRange({title, New String(dateChars), summary})
                                    item.ToolTipText = summary

                                    ' In this branch cancellation is checked after the item is
                                    ' built but before it is reported. A cancel requested by this
                                    ' point stops this item from being reported.
                                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                    e.ReportProgress(0, item)
                                    e.ItemCount += 1
                                End If
                            End While
                        Catch ex As Exception
                            ' Me.Invoke runs the message call on the UI thread and blocks this
                            ' worker until ShowMessageHandler returns. The message text puts the
                            ' task type between two pooled strings.
                            Me.Invoke(ShowMessageHandler, String.Concat(StringPool.Get(-339651543), CStr(taskType), StringPool.Get(-339651385)), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End While
                Catch ex As Exception
                    Me.Invoke(ShowMessageHandler, String.Concat(StringPool.Get(-339651543), CStr(taskType), StringPool.Get(-339651385)), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            ' Tasks 6, 9 and 22 read one JSON API. Each task chooses its own section name and
            ' media path prefix. Task 6 has no prefix, and a Nothing prefix concatenates as an
            ' empty string.
            Case 6, 9, 22

                e.Address = Globals.Task6Address
                Dim section As String
                Dim mediaPath As String
                Select Case taskType
                    Case 9
                        section = StringPool.Get(-339629631)
                        mediaPath = StringPool.Get(-339629584)
                    Case 22
                        section = StringPool.Get(-339629594)
                        mediaPath = StringPool.Get(-339629673)
                    Case Else
                        section = StringPool.Get(-339629669)
                        mediaPath = Nothing
                End Select

                ' Globals.Task6ApiUrl is filled once from a configuration page and reused by later
                ' calls for tasks 6, 9 and 22. An empty configuration response installs pooled
                ' fallback addresses. When the page lacks either pattern, the empty group value is
                ' stored.
                If Globals.Task6ApiUrl Is Nothing Then
                    Dim config As String = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339629686)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(config) Then
                        Globals.Task6ApiUrl = StringPool.Get(-339629652)
                        Globals.Task6MediaUrl = StringPool.Get(-339630064)
                    Else
                        Globals.Task6ApiUrl = Regex.Match(config, StringPool.Get(-339629875)).Groups(1).Value.Trim()
                        Globals.Task6MediaUrl = Regex.Match(config, StringPool.Get(-339629851)).Groups(1).Value.Trim()
                    End If
                End If

                ' A pooled placeholder in the API address is replaced by the section name.
                Dim listJson As String = WebHelper.Download(Globals.Task6ApiUrl.Replace(StringPool.Get(-339629928), section), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(listJson) Then Exit Sub

                Dim root As JObject = CType(JsonConvert.DeserializeObject(listJson), JObject)
                ' The list is a JSON object whose property names are ids, stored as Id, and whose
                ' values are entries. Entries whose pooled media field is JSON null are skipped
                ' entirely.
                For Each entry As KeyValuePair(Of String, JToken) In root.Value(Of JObject)(StringPool.Get(-339629938))
                    If entry.Value(StringPool.Get(-339629904)).Type <> JTokenType.Null Then
                        Dim entryDate As Date
                        ' The date is read from one pooled field. If that parse fails, it is read
                        ' from a second pooled field.
                        Try
                            entryDate = Date.Parse(entry.Value(StringPool.Get(-339629913)).ToString(), WebHelper.Culture)
                        Catch
                            entryDate = Date.Parse(entry.Value(StringPool.Get(-339629227)).ToString(), WebHelper.Culture)
                        End Try

                        ' Url and StreamId both append the media field to the task's path prefix;
                        ' Url also puts BaseUrl in front. Duration converts a seconds field
                        ' through its string form. Description joins the category, a pooled
                        ' separator and another field.
                        Dim item As New ProgramItem With {
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = entry.Value(StringPool.Get(-339629243)).ToString(),
                            .Category = entry.Value(StringPool.Get(-339629197)).ToString(),
                            .AirDate = entryDate,
                            .Url = String.Concat(e.BaseUrl, mediaPath, entry.Value(StringPool.Get(-339629904)).ToString()),
                            .Id = entry.Key,
                            .StreamId = String.Concat(mediaPath, entry.Value(StringPool.Get(-339629904)).ToString()),
                            .Duration = TimeSpan.FromSeconds(CDbl(entry.Value(StringPool.Get(-339628636)).ToString())),
                            .Description = String.Concat(.Category, StringPool.Get(-339651619), entry.Value(StringPool.Get(-339629211)).ToString()),
                            .Rating = entry.Value(StringPool.Get(-339629208)).ToString()}
                        ' The image is optional. If the nested field is missing, the access throws
                        ' and ImageUrl is left unset.
                        Try
                            item.ImageUrl = String.Concat(StringPool.Get(-339629307), entry.Value(StringPool.Get(-339629267))(StringPool.Get(-339629101)).ToString())
                        Catch
                        End Try
                        ' If this parse fails, AirDate keeps the date taken from the entry above.
                        Try
                            item.AirDate = Date.Parse(dateText, WebHelper.Culture)
                        Catch ex As Exception
                        End Try
                        Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                        dateChars(0) = Char.ToUpper(dateChars(0))
                        item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                        item.ToolTipText = item.Description
                        item.Text = item.SubItems(1).Text
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    End If
                Next

            ' Task 7 with sourceId 0 reads one JSON feed. Any other sourceId pages through HTML
            ' category listings.
            Case 7

                e.Address = Globals.Task7Address
                If sourceId = 0 Then
                    html = WebHelper.Download(StringPool.Get(-339629118), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub

                    Dim root As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
                    For Each video As JToken In root(StringPool.Get(-339629125))
                        If Not e.IsBusy Or e.CancellationPending Then Exit Select
                        ' Description falls back to an empty string token when the field is
                        ' absent. Url appends a pooled suffix to the link field. Duration is read
                        ' in minutes, so 90 gives 1:30:00. IsPaid is converted with CBool.
                        Dim item As New ProgramItem With {
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = CStr(video(StringPool.Get(-339629141))),
                            .Text = .Title,
                            .Description = CStr(If(video(StringPool.Get(-339629487)) IsNot Nothing, video(StringPool.Get(-339629487)), CType(String.Empty, JToken))),
                            .Author = CStr(video(StringPool.Get(-339629497))),
                            .Url = String.Concat(video(StringPool.Get(-339629491)).ToString(), StringPool.Get(-339629453)),
                            .AirDate = Date.Parse(CStr(video(StringPool.Get(-339629471))), WebHelper.Culture),
                            .Duration = TimeSpan.FromMinutes(CDbl(video(StringPool.Get(-339629545)))),
                            .ImageUrl = CStr(video(StringPool.Get(-339629539))),
                            .InfoUrl = CStr(video(StringPool.Get(-339629560))),
                            .IsPaid = CBool(video(StringPool.Get(-339629531)))}
                        Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                        dateChars(0) = Char.ToUpper(dateChars(0))
                        item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next
                Else
                    Dim pageUrl As String
                    ' sourceId 1 uses one pooled URL template, and every higher id uses another.
                    ' In both, a pooled placeholder is replaced by Task7Categories(sourceId) and
                    ' the page number is appended.
                    If sourceId = 1 Then
                        pageUrl = StringPool.Get(-339629525)
                    Else
                        pageUrl = StringPool.Get(-339629413)
                    End If
                    Dim pageNumber As Integer = 1
                    Dim matches As MatchCollection
                    ' Paging starts at 1. It stops after the first page that yields no matches, or
                    ' immediately when a download comes back empty. Any page with matches triggers
                    ' a request for the next page.
                    Do
                        html = WebHelper.Download(String.Concat(pageUrl.Replace(StringPool.Get(-339630827), Globals.Task7Categories(CInt(sourceId))), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        If String.IsNullOrEmpty(html) Then Exit Sub
                        matches = Regex.Matches(html, Globals.Task7Pattern, RegexOptions.ExplicitCapture Or RegexOptions.Singleline)

                        For Each match As Match In matches
                            If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                            ' Url replaces one pooled substring of the captured link with another.
                            ' HasTime is False, so the date column uses the short format.
                            Dim item As New ProgramItem With {
                                .ChannelId = CUInt(Globals.ItemGroup),
                                .Title = match.Groups(StringPool.Get(-339650895)).Value,
                                .Text = .Title,
                                .HasTime = False,
                                .BaseUrl = e.BaseUrl,
                                .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value,
                                .Url = match.Groups(StringPool.Get(-339651595)).Value.Replace(StringPool.Get(-339630823), StringPool.Get(-339630835))}
                            Try
                                item.AirDate = Date.Parse(match.Groups(StringPool.Get(-339651589)).Value, WebHelper.Culture)
                            Catch ex As Exception
                            End Try
                            Dim dateChars As Char() = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture).ToCharArray()
                            dateChars(0) = Char.ToUpper(dateChars(0))
                            item.SubItems.AddRange({item.Title, New String(dateChars), String.Empty})
                            item.Text = item.SubItems(1).Text
                            e.ReportProgress(0, item)
                            e.ItemCount += 1
                        Next
                        pageNumber += 1
                    Loop While matches.Count > 0
                End If

            ' Task 8 lists program pages from one entry of Task8Paths, or from a range of entries.
            ' For each program it then follows either a redirect to a separate feed address or a
            ' feed id embedded in the page.
            Case 8

                e.Address = Globals.Task8Address
                ' pathIndex starts at sourceId. For sourceId 0 the path used is pathIndex + 1, so
                ' the loop walks Task8Paths(1) to Task8Paths(Count - 2). With 5 paths, pathIndex
                ' 0, 1 and 2 fetch paths 1, 2 and 3, and the loop stops when pathIndex reaches 3.
                ' Any other sourceId fetches Task8Paths(sourceId) once, because the While
                ' condition needs sourceId <= 0 and sourceId is unsigned.
                Dim pathIndex As Integer = CInt(sourceId)
                Dim seenIds As New List(Of Integer)
                Do
                    html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task8Paths(If(sourceId = 0, pathIndex + 1, pathIndex))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    Dim programs As MatchCollection = Regex.Matches(html, StringPool.Get(-339630797), RegexOptions.IgnoreCase Or RegexOptions.Singleline)

                    For Each program As Match In programs
                        Dim redirectUrl As String = Nothing
                        ' This request passes a pooled value and the redirectUrl variable in the
                        ' slots after the URL, with False for the proxy flag. Whether redirectUrl
                        ' gets filled depends on WebHelper.Download. Its value then selects one of
                        ' the two feed routes.
                        html = WebHelper.Download(String.Concat(e.BaseUrl, program.Groups(1).Value), Nothing, Nothing, Nothing, StringPool.Get(-339630631), redirectUrl, False, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

                        ' The redirect route is taken when a redirect target exists and, after
                        ' dropping its first seven characters, it does not start with a pooled
                        ' prefix. Otherwise the downloaded page body is searched for a feed id.
                        If redirectUrl IsNot Nothing AndAlso Not redirectUrl.Substring(7).StartsWith(StringPool.Get(-339630648)) Then
                            ' The feed URL uses two derived pieces. The first is the program path
                            ' without its first character, cut at the first slash, with three more
                            ' leading characters dropped: "/abcname/x" gives "name". The second is
                            ' the redirect target after its first seven characters, up to the
                            ' first dot.
                            Dim feed As New XPathDocument(String.Concat(StringPool.Get(-339630594), program.Groups(1).Value.Substring(1).Split("/"c)(0).Substring(3), StringPool.Get(-339630661), redirectUrl.Substring(7).Split("."c)(0)))
                            Dim feedNavigator As XPathNavigator = feed.CreateNavigator()
                            Dim shows As XPathNodeIterator = feedNavigator.Select(StringPool.Get(-339630685))

                            While shows.MoveNext()
                                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                Dim showId As Integer = shows.Current.SelectSingleNode(StringPool.Get(-339631010)).ValueAsInt
                                Dim showDocument As New XPathDocument(String.Concat(StringPool.Get(-339631036), CStr(showId)))
                                Dim showNavigator As XPathNavigator = showDocument.CreateNavigator()
                                ' A show whose pooled node holds -1 is skipped before any of its
                                ' videos are read.
                                If CDbl(showNavigator.SelectSingleNode(StringPool.Get(-339631102)).Value) = -1 Then Continue While

                                ' The video selection is built per show by placing showId between
                                ' two pooled XPath fragments.
                                Dim videos As XPathNodeIterator = showNavigator.Select(String.Concat(StringPool.Get(-339631043), CStr(showId), StringPool.Get(-339630883)))
                                While videos.MoveNext()
                                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                    Dim videoId As Integer = videos.Current.SelectSingleNode(StringPool.Get(-339651552)).ValueAsInt
                                    ' The title starts as two show-level fields joined by a pooled
                                    ' separator. A subtitle is appended only when the title does
                                    ' not already contain it. Any copy of the title inside the
                                    ' subtitle is removed before appending.
                                    title = String.Concat(shows.Current.SelectSingleNode(StringPool.Get(-339630909)).Value, StringPool.Get(-339651619), shows.Current.SelectSingleNode(StringPool.Get(-339630862)).Value)
                                    Dim subtitle As String = videos.Current.SelectSingleNode(StringPool.Get(-339628317)).Value.Trim()
                                    If Not String.IsNullOrEmpty(subtitle) AndAlso Not title.Contains(subtitle) Then
                                        title = String.Concat(title, StringPool.Get(-339651619), subtitle.Replace(title, Nothing).Trim())
                                    End If
                                    ' dateText joins two show-level fields with a pooled
                                    ' separator, so every video of a show gets the same date.
                                    dateText = String.Concat(shows.Current.SelectSingleNode(StringPool.Get(-339630874)).Value, StringPool.Get(-339641650), shows.Current.SelectSingleNode(StringPool.Get(-339630957)).Value)
                                    summary = Regex.Replace(videos.Current.SelectSingleNode(StringPool.Get(-339628358)).Value, StringPool.Get(-339629742), String.Empty)

                                    Dim pageUrl As String = Nothing
                                    ' A video without its own page node links to a page built from
                                    ' a pooled prefix and showId.
                                    If videos.Current.SelectSingleNode(StringPool.Get(-339630963)) IsNot Nothing Then
                                        pageUrl = videos.Current.SelectSingleNode(StringPool.Get(-339630963)).Value
                                    Else
                                        pageUrl = String.Concat(StringPool.Get(-339630925), CStr(showId))
                                    End If

                                    Dim mediaUrl As String = Nothing
                                    For Each quality As String In {StringPool.Get(-339629756), StringPool.Get(-339629750), StringPool.Get(-339629709), StringPool.Get(-339629728)}
                                        Try
                                            mediaUrl = videos.Current.SelectSingleNode(String.Concat(StringPool.Get(-339629808), quality)).Value
                                            If Not String.IsNullOrEmpty(mediaUrl) Then Exit For
                                        Catch
                                        End Try
                                    Next

                                    Dim item As New ProgramItem With {
                                        .Text = title,
                                        .ChannelId = CUInt(Globals.ItemGroup),
                                        .Title = title,
                                        .Description = summary,
                                        .Id = CStr(videoId),
                                        .Url = pageUrl,
                                        .ImageUrl = videos.Current.SelectSingleNode(StringPool.Get(-339629784)).Value,
                                        .MediaUrl = mediaUrl}
                                    Try
                                        item.AirDate = Date.Parse(dateText, WebHelper.Culture)
                                    Catch ex As Exception
                                    End Try
                                    ' HasTime is forced to False, and the date column uses the
                                    ' short format to match.
                                    item.HasTime = False
                                    Dim dateChars As Char() = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture).ToCharArray()
                                    dateChars(0) = Char.ToUpper(dateChars(0))
                                    item.SubItems.AddRange({title, New String(dateChars), summary})
                                    item.ToolTipText = summary
                                    e.ReportProgress(0, item)
                                    e.ItemCount += 1
                                End While
                            End While
                        Else
                            ' Without a qualifying redirect, a page that is empty or lacks a
                            ' pooled marker is skipped, and the next program is tried.
                            If String.IsNullOrEmpty(html) Then Continue For
                            If Not html.Contains(StringPool.Get(-339630264)) Then Continue For

                            ' Group 1 of a pooled pattern gives the feed id that is appended to
                            ' the feed address. A page without a match yields an empty id.
                            Dim feedId As String = Regex.Match(html, StringPool.Get(-339630236), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                            Dim document As New XPathDocument(String.Concat(StringPool.Get(-339631036), feedId))
                            Dim navigator As XPathNavigator = document.CreateNavigator()
                            Dim videos As XPathNodeIterator = navigator.Select(StringPool.Get(-339628335))

                            While videos.MoveNext()
                                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                Dim videoId As Integer = videos.Current.SelectSingleNode(StringPool.Get(-339651552)).ValueAsInt
                                ' Only this route deduplicates. seenIds covers every program and
                                ' path of the run, while the redirect route reports repeated
                                ' videos again.
                                If seenIds.Contains(videoId) Then Continue While
                                seenIds.Add(videoId)

                                title = videos.Current.SelectSingleNode(StringPool.Get(-339628339)).Value
                                Dim subtitle As String = videos.Current.SelectSingleNode(StringPool.Get(-339628317)).Value.Trim()
                                If Not String.IsNullOrEmpty(subtitle) AndAlso Not title.Contains(subtitle) Then
                                    title = String.Concat(title, StringPool.Get(-339651619), subtitle)
                                End If
                                dateText = videos.Current.SelectSingleNode(StringPool.Get(-339628414)).Value.Insert(10, StringPool.Get(-339641650))
                                summary = Regex.Replace(videos.Current.SelectSingleNode(StringPool.Get(-339628358)).Value, StringPool.Get(-339629742), String.Empty)

                                Dim pageUrl As String = Nothing
                                Try
                                    pageUrl = videos.Current.SelectSingleNode(StringPool.Get(-339630963)).Value
                                Catch ex As Exception
                                    ' When the page node is missing, .Value throws. The page URL
                                    ' is then rebuilt from BaseUrl, the program path, a pooled
                                    ' segment and the video id.
                                    pageUrl = String.Concat(e.BaseUrl, program.Groups(1).Value, StringPool.Get(-339630321), CStr(videoId))
                                End Try

                                Dim mediaUrl As String = Nothing
                                For Each quality As String In {StringPool.Get(-339629756), StringPool.Get(-339629750), StringPool.Get(-339629709), StringPool.Get(-339629728)}
                                    Try
                                        mediaUrl = videos.Current.SelectSingleNode(String.Concat(StringPool.Get(-339629808), quality)).Value
                                        If Not String.IsNullOrEmpty(mediaUrl) Then Exit For
                                    Catch
                                    End Try
                                Next

                                Dim item As New ProgramItem With {
                                    .Text = title,
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .Title = title,
                                    .Description = summary,
                                    .Id = CStr(videoId),
                                    .Url = pageUrl,
                                    .ImageUrl = videos.Current.SelectSingleNode(StringPool.Get(-339629784)).Value,
                                    .MediaUrl = mediaUrl}
                                Try
                                    item.AirDate = Date.Parse(dateText, WebHelper.Culture)
                                Catch ex As Exception
                                End Try
                                Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                item.SubItems.AddRange({title, New String(dateChars), summary})
                                item.ToolTipText = summary
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            End While
                        End If
                    Next
                    pathIndex += 1
                Loop While sourceId <= 0 AndAlso pathIndex <> Globals.Task8Paths.Count() - 2

            ' Task 17 walks Task17Paths in the same way task 8 walks its paths. Every program is
            ' resolved through a pooled program page whose feed id is found by a regex.
            Case 17

                e.Address = Globals.Task17Address
                Dim pathIndex As Integer = CInt(sourceId)
                Do
                    html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task17Paths(If(sourceId = 0, pathIndex + 1, pathIndex))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    Dim programs As MatchCollection = Regex.Matches(html, StringPool.Get(-339630285), RegexOptions.IgnoreCase Or RegexOptions.Singleline)

                    For Each program As Match In programs
                        ' The program page is requested without the proxy. Its feed id is group 1
                        ' of a pooled pattern. A missing match gives an empty id, which still
                        ' forms a feed URL.
                        html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339630089), program.Groups(1).Value), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                        Dim feedMatch As Match = Regex.Match(html, StringPool.Get(-339630157), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                        Dim document As New XPathDocument(String.Concat(StringPool.Get(-339630173), feedMatch.Groups(1).Value))
                        Dim navigator As XPathNavigator = document.CreateNavigator()
                        Dim videos As XPathNodeIterator = navigator.Select(StringPool.Get(-339628335))

                        While videos.MoveNext()
                            If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                            Dim videoId As Integer = videos.Current.SelectSingleNode(StringPool.Get(-339651552)).ValueAsInt
                            ' Videos whose id is -1 are skipped. This task does no deduplication,
                            ' so a video listed under several programs is reported each time.
                            If videoId <> -1 Then
                                title = videos.Current.SelectSingleNode(StringPool.Get(-339628339)).Value
                                Dim subtitle As String = videos.Current.SelectSingleNode(StringPool.Get(-339628317)).Value.Trim()
                                If Not String.IsNullOrEmpty(subtitle) AndAlso Not title.Contains(subtitle) Then
                                    title = String.Concat(title, StringPool.Get(-339651619), subtitle)
                                End If
                                dateText = videos.Current.SelectSingleNode(StringPool.Get(-339628414)).Value.Insert(10, StringPool.Get(-339641650))
                                summary = Regex.Replace(videos.Current.SelectSingleNode(StringPool.Get(-339628358)).Value, StringPool.Get(-339629742), String.Empty)

                                Dim pageUrl As String
                                Try
                                    pageUrl = videos.Current.SelectSingleNode(StringPool.Get(-339630963)).Value
                                Catch ex As Exception
                                    ' A missing page node makes .Value throw. A pooled prefix
                                    ' followed by the video id is used instead.
                                    pageUrl = String.Concat(StringPool.Get(-339630482), CStr(videoId))
                                End Try

                                Dim mediaUrl As String = Nothing
                                For Each quality As String In {StringPool.Get(-339629756), StringPool.Get(-339629750), StringPool.Get(-339629709), StringPool.Get(-339629728)}
                                    Try
                                        mediaUrl = videos.Current.SelectSingleNode(String.Concat(StringPool.Get(-339629808), quality)).Value
                                        If Not String.IsNullOrEmpty(mediaUrl) Then Exit For
                                    Catch
                                    End Try
                                Next

                                Dim item As New ProgramItem With {
                                    .Text = title,
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .Title = title,
                                    .Description = summary,
                                    .Id = CStr(videoId),
                                    .Url = pageUrl,
                                    .ImageUrl = videos.Current.SelectSingleNode(StringPool.Get(-339629784)).Value,
                                    .MediaUrl = mediaUrl}
                                Try
                                    item.AirDate = Date.Parse(dateText, WebHelper.Culture)
                                Catch ex As Exception
                                End Try
                                Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                item.SubItems.AddRange({title, New String(dateChars), summary})
                                item.ToolTipText = summary
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            End If
                        End While
                    Next
                    pathIndex += 1
                Loop While sourceId <= 0 AndAlso pathIndex <> Globals.Task17Paths.Count() - 2

            ' Tasks 12 and 25 differ only in the address they use. Both find a feed URL on the
            ' home page, collect numeric ids from the feed and resolve each id through an AMF
            ' service.
            Case 12, 25

                e.Address = If(taskType = 12, Globals.Task12Address, Globals.Task25Address)
                ' The home page, and the feed fetched next, are decoded as UTF-8 through the
                ' Encoding argument.
                html = WebHelper.Download(e.BaseUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub

                Dim feedUrl As String = Regex.Match(html, StringPool.Get(-339650806), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                ' A feed link that does not start with the pooled prefix is treated as relative
                ' and prefixed with the task's address.
                If Not feedUrl.StartsWith(StringPool.Get(-339668665)) Then
                    feedUrl = String.Concat(If(taskType = 12, Globals.Task12Address, Globals.Task25Address), feedUrl)
                End If

                html = WebHelper.Download(feedUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub

                Dim videos As New List(Of Dictionary(Of String, Object))
                Dim ids As MatchCollection = Regex.Matches(html, StringPool.Get(-339630547), RegexOptions.IgnoreCase Or RegexOptions.Singleline)

                For Each idMatch As Match In ids
                    ' Each id makes one AMF message with a single body. The body holds two pooled
                    ' strings and an argument list containing the id. The message is serialised
                    ' into a MemoryStream, and the bytes are posted.
                    Dim request As New AmfMessage(0)
                    Dim body As New AmfBody(StringPool.Get(-339630366), StringPool.Get(-339630459), New ArrayList(New Double() {Convert.ToDouble(idMatch.Groups(1).Value)}))
                    request.AddBody(body)

                    Dim requestData As Byte() = Nothing
                    ' ToArray is called after the writer's Using block ends. That still works if
                    ' disposing the writer closed the stream, because MemoryStream.ToArray is
                    ' allowed after Close.
                    Using stream As New MemoryStream()
                        Using writer As New AmfWriter(stream)
                            writer.WriteMessage(request)
                        End Using
                        requestData = stream.ToArray()
                    End Using

                    Dim responseData As Byte() = Nothing
                    ' A failed upload skips this ID.
                    Try
                        Using client As New WebClient()
                            client.Headers.Add(HttpRequestHeader.ContentType, StringPool.Get(-339630454))
                            responseData = client.UploadData(StringPool.Get(-339630430), requestData)
                        End Using
                    Catch
                        Continue For
                    End Try

                    ' The content of the first reply body is cast to a dictionary and appended to
                    ' videos. The second call reads that record's id field back through
                    ' videos.Last().
                    Using reader As New AmfReader(New MemoryStream(responseData))
                        Dim response As AmfMessage = reader.ReadMessage()
                        videos.Add(CType(response.GetBody(0).Content, Dictionary(Of String, Object)))
                    End Using

                    request = New AmfMessage(0)
                    ' The second call sends the record's id to another pooled target. Its reply
                    ' content is enumerated as dictionaries, and each one is appended after the
                    ' first record.
                    body = New AmfBody(StringPool.Get(-339631794), StringPool.Get(-339630459), New ArrayList(New Double() {Convert.ToDouble(videos.Last()(StringPool.Get(-339651264)))}))
                    request.AddBody(body)

                    Using stream As New MemoryStream()
                        Using writer As New AmfWriter(stream)
                            writer.WriteMessage(request)
                        End Using
                        requestData = stream.ToArray()
                    End Using

                    ' If this second upload fails, Continue For skips only the related list. The
                    ' record added from the first reply stays in videos.
                    Try
                        Using client As New WebClient()
                            client.Headers.Add(HttpRequestHeader.ContentType, StringPool.Get(-339630454))
                            responseData = client.UploadData(StringPool.Get(-339630430), requestData)
                        End Using
                    Catch
                        Continue For
                    End Try

                    Using reader As New AmfReader(New MemoryStream(responseData))
                        Dim response As AmfMessage = reader.ReadMessage()
                        For Each related As Dictionary(Of String, Object) In response.GetBody(0).Content
                            videos.Add(related)
                        Next
                    End Using
                Next

                ' Nothing is reported until every id has been resolved. With no records the call
                ' ends here.
                If videos.Count = 0 Then Exit Sub

                For Each video As Dictionary(Of String, Object) In videos
                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                    ' The date field holds seconds since 1970-01-01 UTC, converted to local time.
                    ' CInt rounds a fractional value first. For example, 86400 gives 2 January
                    ' 1970 00:00 UTC before the conversion. HasTime is False.
                    Dim item As New ProgramItem With {
                        .BaseUrl = e.BaseUrl,
                        .ChannelId = CUInt(Globals.ItemGroup),
                        .Id = CStr(video(StringPool.Get(-339651264))),
                        .ImageUrl = CStr(video(StringPool.Get(-339631761))),
                        .Url = CStr(video(StringPool.Get(-339631853))),
                        .MediaUrl = CStr(video(StringPool.Get(-339651595))),
                        .AirDate = New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(CInt(video(StringPool.Get(-339631866)))).ToLocalTime(),
                        .HasTime = False}

                    ' Title is the name lower-cased, with its first character upper-cased.
                    Dim titleChars As Char() = video(StringPool.Get(-339650895)).ToString().ToLower().ToCharArray()
                    titleChars(0) = Char.ToUpper(titleChars(0))
                    item.Title = New String(titleChars)
                    ' A second field, capitalised the same way, is appended after a pooled
                    ' separator. If it is missing or empty, the exception is swallowed and the
                    ' title stays as one part.
                    Try
                        titleChars = video(StringPool.Get(-339631864)).ToString().ToLower().ToCharArray()
                        titleChars(0) = Char.ToUpper(titleChars(0))
                        item.Title &= String.Concat(StringPool.Get(-339651619), New String(titleChars))
                    Catch
                    End Try

                    Dim dateChars As Char() = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture).ToCharArray()
                    dateChars(0) = Char.ToUpper(dateChars(0))
                    item.SubItems.AddRange({item.Title, New String(dateChars), String.Empty})
                    item.Text = item.Title
                    e.ReportProgress(0, item)
                    e.ItemCount += 1
                Next

            ' Task 13 reads a first page to learn the last offset. It then fetches pages from
            ' offset 0 in steps of 6.
            Case 13

                e.Address = Globals.Task13Address
                html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task13Paths(CInt(sourceId))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub

                Dim pattern As String = Globals.Task13Pattern
                ' Only sourceIds above 0 use the category pattern and read lastOffset from the
                ' last match of a pooled pattern (RightToLeft returns the final occurrence first).
                ' sourceId 0, or a value that cannot be converted, keeps lastOffset at 0, so only
                ' offset 0 is fetched.
                If sourceId > 0 Then
                    pattern = Globals.Task13CategoryPattern
                    Try
                        lastOffset = CInt(Regex.Match(html, StringPool.Get(-339631813), RegexOptions.IgnoreCase Or RegexOptions.RightToLeft).Groups(1).Value)
                    Catch
                    End Try
                End If

                ' With lastOffset 14 the offsets are 0, 6 and 12. Offset 0 is downloaded again
                ' here, even though the first page was already fetched.
                For offset As Integer = 0 To lastOffset Step 6
                    ' This Exit For ends the offset loop, while the item loop inside uses Exit
                    ' Sub. Both end the listing.
                    If Not e.IsBusy Or e.CancellationPending Then Exit For
                    html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task13Paths(CInt(sourceId)), StringPool.Get(-339631664), CStr(offset)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    Dim matches As MatchCollection = Regex.Matches(html, pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)

                    For Each match As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        Dim item As New ProgramItem With {
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339650895)).Value).Trim(),
                            .ImageUrl = String.Concat(StringPool.Get(-339631667), match.Groups(StringPool.Get(-339651645)).Value),
                            .BaseUrl = e.BaseUrl,
                            .HasTime = False,
                            .Url = String.Concat(e.BaseUrl, StringPool.Get(-339658156), match.Groups(StringPool.Get(-339651595)).Value)}
                        Try
                            ' A pooled substring is replaced in the date text before HTML decoding
                            ' and parsing. A failure leaves AirDate unset.
                            item.AirDate = Date.Parse(WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339651589)).Value.Replace(StringPool.Get(-339631646), StringPool.Get(-339658172))), WebHelper.Culture)
                        Catch ex As Exception
                        End Try
                        Dim dateChars As Char() = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture).ToCharArray()
                        dateChars(0) = Char.ToUpper(dateChars(0))
                        item.SubItems.AddRange({item.Title, New String(dateChars), String.Empty})
                        item.Text = item.Title
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next
                Next

            ' Task 37 passes, in the third Download argument, a string built from a pooled prefix,
            ' the Task37Categories entry, a pooled separator and the page number. It pages until a
            ' response yields no matches.
            Case 37

                e.Address = Globals.Task37Address
                ' FinishedCount is reset before any page is read.
                e.FinishedCount = 0
                Dim pageNumber As UInteger = 1
                Dim matches As MatchCollection
                Do
                    html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339631640)), Nothing, String.Concat(StringPool.Get(-339631698), Globals.Task37Categories(CInt(sourceId)), StringPool.Get(-339632040), CStr(pageNumber)), Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 60000, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    matches = Regex.Matches(html, Globals.Task37Pattern, RegexOptions.ExplicitCapture Or RegexOptions.Singleline)

                    For Each match As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        ' Id, MediaUrl, and the relative image and page links all come from named
                        ' groups. The image and page links get BaseUrl in front, while MediaUrl is
                        ' used as captured.
                        Dim item As New ProgramItem With {
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = match.Groups(StringPool.Get(-339650895)).Value,
                            .Text = .Title,
                            .HasTime = False,
                            .BaseUrl = e.BaseUrl,
                            .Id = match.Groups(StringPool.Get(-339628171)).Value,
                            .ImageUrl = String.Concat(e.BaseUrl, match.Groups(StringPool.Get(-339651645)).Value),
                            .Url = String.Concat(e.BaseUrl, match.Groups(StringPool.Get(-339632051)).Value),
                            .MediaUrl = match.Groups(StringPool.Get(-339651595)).Value}
                        Try
                            item.AirDate = Date.Parse(match.Groups(StringPool.Get(-339651589)).Value, WebHelper.Culture)
                        Catch ex As Exception
                        End Try
                        dateText = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture)
                        Dim dateChars As Char() = dateText.ToCharArray()
                        dateChars(0) = Char.ToUpper(dateChars(0))
                        item.SubItems.AddRange({match.Groups(StringPool.Get(-339650895)).Value, New String(dateChars), String.Empty})
                        item.Text = item.SubItems(1).Text
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next
                    pageNumber += 1
                Loop While matches.Count > 0

            ' Task 15 returns at once when Task15Categories is empty, so sourceId indexes the
            ' table only when it has entries.
            Case 15

                If Globals.Task15Categories.Count = 0 Then Exit Sub
                e.Address = Globals.Task15Address
                ' The listing URL joins a pooled prefix, Task15Host, a pooled path and the
                ' category.
                html = WebHelper.Download(String.Concat(StringPool.Get(-339651022), Globals.Task15Host, StringPool.Get(-339632008), Globals.Task15Categories(CInt(sourceId))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub

                Dim root As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
                For Each entry As JObject In root(StringPool.Get(-339632103))
                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                    ' Each entry costs one more request for its details. The request is made after
                    ' the cancellation check.
                    html = WebHelper.Download(String.Concat(StringPool.Get(-339651022), Globals.Task15Host, StringPool.Get(-339632120), entry(StringPool.Get(-339631913)).ToString()), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    Dim details As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
                    ' The stream id comes from the first element of a pooled collection that
                    ' passes IsStreamEntry. Take(1).ElementAtOrDefault(0) yields Nothing when no
                    ' element passes.
                    Dim streamId As String = CStr(details(StringPool.Get(-339631911))(StringPool.Get(-339631885)).Where(AddressOf IsStreamEntry).Take(1).ElementAtOrDefault(0).SelectToken(StringPool.Get(-339631902)))

                    ' AirDate treats the date field as seconds since 1970-01-01 UTC, converted to
                    ' local time; CDbl keeps fractional seconds. Url rewrites one pooled part of
                    ' the entry's link and then appends a pooled segment, the stream id and a
                    ' pooled suffix.
                    Dim item As New ProgramItem With {
                        .ChannelId = CUInt(Globals.ItemGroup),
                        .Title = CStr(entry(StringPool.Get(-339650895))),
                        .Text = .Title,
                        .AirDate = New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(CDbl(entry(StringPool.Get(-339651589)))).ToLocalTime(),
                        .BaseUrl = e.BaseUrl,
                        .Url = String.Concat(entry(StringPool.Get(-339631980)).ToString().Replace(StringPool.Get(-339631996), StringPool.Get(-339631947)), StringPool.Get(-339631967), streamId, StringPool.Get(-339658156)),
                        .Description = CStr(entry(StringPool.Get(-339631274))),
                        .ImageUrl = CStr(entry(StringPool.Get(-339631270)))}
                    Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                    dateChars(0) = Char.ToUpper(dateChars(0))
                    item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                    e.ReportProgress(0, item)
                    e.ItemCount += 1
                Next

            ' Task 16 with sourceId 0 to 2 reads JSON series lists from Task16Urls(1),
            ' Task16Urls(2) or both. sourceId 3 and above page through HTML instead.
            Case 16

                e.Address = Globals.Task16Address
                If sourceId < 3 Then
                    ' The bounds work out as follows: sourceId 0 gives urlIndex 1 to 2, sourceId 1
                    ' gives 1 to 1, and sourceId 2 gives 2 to 2.
                    For urlIndex As Integer = If(sourceId < 2, 1, 2) To If(sourceId = 1, 1, 2)
                        html = WebHelper.Download(Globals.Task16Urls(urlIndex), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        ' An empty list response ends the whole call, including a second URL not
                        ' yet read.
                        If String.IsNullOrEmpty(html) Then Exit Sub

                        Dim root As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
                        For Each series As JToken In root(StringPool.Get(-339631286))
                            ' The episode URL is derived from the list URL by two pooled
                            ' replacements, with the series id appended. It is fetched without the
                            ' proxy. An empty episode response skips that series.
                            html = WebHelper.Download(String.Concat(Globals.Task16Urls(urlIndex).Replace(StringPool.Get(-339631235), StringPool.Get(-339631251)).Replace(StringPool.Get(-339631353), StringPool.Get(-339631348)), series(StringPool.Get(-339651264)).ToString()), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                            If String.IsNullOrEmpty(html) Then Continue For

                            Dim episodes As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
                            For Each episode As JToken In episodes(StringPool.Get(-339631312))
                                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                ' Title is the series name, so all episodes of a series share one
                                ' title. AirDate converts the episode's date field with Value(Of
                                ' Date).
                                Dim item As New ProgramItem With {
                                    .BaseUrl = e.BaseUrl,
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .Title = CStr(series(StringPool.Get(-339650895))),
                                    .Text = .Title,
                                    .ImageUrl = CStr(episode(StringPool.Get(-339631323))),
                                    .Url = CStr(episode(StringPool.Get(-339631150))),
                                    .AirDate = episode.Value(Of Date)(StringPool.Get(-339651589)),
                                    .Description = CStr(episode(StringPool.Get(-339651782)))}
                                Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            Next
                        Next
                    Next
                Else
                    ' The HTML route resets FinishedCount. Every page request carries a single
                    ' header built from two pooled strings.
                    e.FinishedCount = 0
                    Dim pageNumber As UInteger = 1
                    Dim matches As MatchCollection
                    Do
                        Dim headers As New Dictionary(Of String, String) From {{StringPool.Get(-339631159), StringPool.Get(-339631136)}}
                        html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task16Urls(CInt(sourceId)), StringPool.Get(-339631163), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, headers, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        If String.IsNullOrEmpty(html) Then Exit Sub
                        matches = Regex.Matches(html, StringPool.Get(-339631203), RegexOptions.ExplicitCapture Or RegexOptions.Singleline)

                        For Each match As Match In matches
                            If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                            ' Order is ItemCount + 1, so the first item has Order 1. The date and
                            ' description columns stay empty.
                            Dim item As New ProgramItem With {
                                .ChannelId = CUInt(Globals.ItemGroup),
                                .Title = match.Groups(StringPool.Get(-339650895)).Value,
                                .Text = .Title,
                                .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value.Replace(StringPool.Get(-339631503), StringPool.Get(-339631519)),
                                .BaseUrl = e.BaseUrl,
                                .Url = String.Concat(e.BaseUrl, match.Groups(StringPool.Get(-339651595)).Value),
                                .Order = e.ItemCount + 1}
                            item.SubItems.AddRange({item.Title, String.Empty, String.Empty})
                            e.ReportProgress(0, item)
                            e.ItemCount += 1
                        Next
                        pageNumber += 1
                    Loop While matches.Count > 0
                End If

            ' Task 18 narrows the page to the blocks matched by a pooled pattern. It joins their
            ' first groups into one string and runs Task18Pattern over that string.
            Case 18

                e.Address = Globals.Task18Address
                html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task18Paths(CInt(sourceId))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub

                Dim blocks As MatchCollection = Regex.Matches(html, StringPool.Get(-339631598), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                ' html starts as Nothing, and &= treats Nothing as empty. After the loop, html
                ' holds only the joined blocks.
                html = Nothing
                For Each block As Match In blocks
                    html &= block.Groups(1).Value
                Next

                blocks = Regex.Matches(html, Globals.Task18Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                For Each match As Match In blocks
                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                    Dim item As New ProgramItem With {
                        .BaseUrl = e.BaseUrl,
                        .ChannelId = CUInt(Globals.ItemGroup),
                        .Title = WebUtility.HtmlDecode(String.Concat(match.Groups(StringPool.Get(-339650895)).Value, StringPool.Get(-339651619), match.Groups(StringPool.Get(-339651800)).Value.Trim())),
                        .Text = .Title,
                        .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value,
                        .Description = match.Groups(StringPool.Get(-339651782)).Value.Trim(),
                        .Order = e.ItemCount + 1,
                        .Url = match.Groups(StringPool.Get(-339651595)).Value}

                    ' Each item fetches its detail page without the proxy. An empty detail page
                    ' ends the whole call, not just this item.
                    html = WebHelper.Download(item.Url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub

                    Try
                        Dim detail As Match = Regex.Match(html, StringPool.Get(-339631577), RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                        Try
                            ' The day text gets the current year appended after a pooled
                            ' separator; hours and minutes from two groups are then added. If the
                            ' parse with this year fails, the previous year is tried. A failure in
                            ' that second attempt reaches the outer Catch, which leaves the date
                            ' column empty.
                            item.AirDate = Date.Parse(String.Concat(detail.Groups(StringPool.Get(-339651589)).Value, StringPool.Get(-339641650), CStr(Now.Year)), WebHelper.Culture).AddHours(CDbl(detail.Groups(StringPool.Get(-339631390)).Value)).AddMinutes(CDbl(detail.Groups(StringPool.Get(-339631466)).Value))
                        Catch ex As Exception
                            item.AirDate = Date.Parse(String.Concat(detail.Groups(StringPool.Get(-339651589)).Value, StringPool.Get(-339641650), CStr(Now.Year - 1)), WebHelper.Culture).AddHours(CDbl(detail.Groups(StringPool.Get(-339631390)).Value)).AddMinutes(CDbl(detail.Groups(StringPool.Get(-339631466)).Value))
                        End Try
                        item.HasTime = True
                        Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                        dateChars(0) = Char.ToUpper(dateChars(0))
                        item.SubItems.AddRange({WebUtility.HtmlDecode(String.Concat(match.Groups(StringPool.Get(-339650895)).Value, StringPool.Get(-339651619), match.Groups(StringPool.Get(-339651800)).Value.Trim())), New String(dateChars), item.Description})
                    Catch ex As Exception
                        item.SubItems.AddRange({WebUtility.HtmlDecode(String.Concat(match.Groups(StringPool.Get(-339650895)).Value, StringPool.Get(-339651619), match.Groups(StringPool.Get(-339651800)).Value.Trim())), String.Empty, item.Description})
                    End Try

                    e.ReportProgress(0, item)
                    e.ItemCount += 1
                Next

            ' Task 21 pages through a JSON API. page counts from 1, and the page total is read
            ' from the first response.
            Case 21

                e.Address = Globals.Task21Address
                Dim pageCount As Integer = 1
                Do
                    page += 1
                    ' Every "1" character in the Task21Urls entry is replaced by the page number.
                    ' For page 2, every "1" becomes "2"; for page 1 the template is unchanged.
                    html = WebHelper.Download(Globals.Task21Urls(CInt(sourceId)).Replace(CStr(1), CStr(page)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub

                    Dim root As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
                    ' pageCount starts at 1 and is overwritten only while it is still 1, which
                    ' normally means from the first response. The loop ends when page equals
                    ' pageCount, so a total of 3 fetches pages 1, 2 and 3.
                    If pageCount = 1 Then pageCount = CInt(root(StringPool.Get(-339631464)))

                    For Each video As JToken In root(StringPool.Get(-339631312))
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        ' Id drops the first 8 characters of a pooled field. Url places Id between
                        ' a pooled prefix and the pooled suffix that task 1 also uses. Duration is
                        ' an integer number of seconds.
                        Dim item As New ProgramItem With {
                            .BaseUrl = e.BaseUrl,
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = CStr(video(StringPool.Get(-339651736))),
                            .Text = .Title,
                            .Id = video(StringPool.Get(-339631435)).ToString().Substring(8),
                            .Url = String.Concat(StringPool.Get(-339631432), .Id, StringPool.Get(-339628660)),
                            .ImageUrl = CStr(video(StringPool.Get(-339624635))),
                            .Duration = TimeSpan.FromSeconds(video.Value(Of Integer)(StringPool.Get(-339624581)))}

                        ' Every "h" in the broadcast text becomes ":" before the text is parsed.
                        Dim broadcast As String = video(StringPool.Get(-339651589)).ToString().Replace("h"c, ":"c)
                        Try
                            ' Text of at most 14 characters is read as a weekday name followed by
                            ' a time. Longer text goes through two pooled replacements and a
                            ' normal Date.Parse.
                            If broadcast.Length <= 14 Then
                                Dim dayName As String = broadcast.Split(" "c)(0).ToLower()
                                Dim time As String = broadcast.Split(" "c)(1)
                                Dim day As Date
                                dayOffset = 0
                                ' The loop steps back from today one day at a time until the day,
                                ' formatted with a pooled format in WebHelper.Culture, equals the
                                ' lower-cased first token. The most recent matching day, including
                                ' today, is used. dayOffset is reset for each video.
                                Do
                                    day = Now.Date.AddDays(dayOffset)
                                    dayOffset -= 1
                                Loop While day.ToString(StringPool.Get(-339624593), WebHelper.Culture) <> dayName
                                ' Hours are characters 0 to 1 of the time token and minutes are
                                ' characters 3 to 4, so "20:45" gives 20 hours and 45 minutes.
                                item.AirDate = day.AddHours(CDbl(time.Substring(0, 2))).AddMinutes(CDbl(time.Substring(3, 2)))
                            Else
                                broadcast = broadcast.Replace(StringPool.Get(-339624686), StringPool.Get(-339651676)).Replace(StringPool.Get(-339624679), StringPool.Get(-339624692))
                                item.AirDate = Date.Parse(broadcast, WebHelper.Culture)
                            End If
                            Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                            dateChars(0) = Char.ToUpper(dateChars(0))
                            item.SubItems.AddRange({item.Title, New String(dateChars), String.Empty})
                        Catch
                            item.SubItems.AddRange({item.Title, String.Empty, String.Empty})
                        End Try

                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next
                Loop While page <> pageCount

            ' Task 23 pages with no upper bound. It stops when a page is empty (Exit Sub), when a
            ' page lacks a pooled marker (Exit Do), or on cancellation.
            Case 23

                e.Address = Globals.Task23Address
                Dim pageNumber As Integer = 1
                Dim seenIds As New List(Of String)
                Do
                    html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339624653), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    If Not html.Contains(StringPool.Get(-339624659)) Then Exit Do

                    Dim matches As MatchCollection = Regex.Matches(html, Globals.Task23Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    For Each match As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        ' The video id is the text after the last "=" of the trimmed link, so
                        ' "a?b=c&v=XY" gives "XY". seenIds covers all pages.
                        Dim videoId As String = match.Groups(StringPool.Get(-339651595)).Value.Trim().Split("="c).Last()
                        If seenIds.Contains(videoId) Then Continue For
                        seenIds.Add(videoId)

                        Dim streamUrl As String = Nothing
                        Dim published As String = Nothing
                        Try
                            ' Each new video costs one info request, made without the proxy. The
                            ' whole lookup sits inside a Try, so a failure leaves published as
                            ' Nothing.
                            Dim infoJson As String = WebHelper.Download(String.Concat(StringPool.Get(-339624487), videoId), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                            Dim info As JObject = CType(JsonConvert.DeserializeObject(infoJson), JObject)
                            ' ElementAtOrDefault(0) is Nothing when no entry passes the filter.
                            ' The following SelectToken then throws, and the Catch leaves both
                            ' values as Nothing.
                            streamUrl = info.SelectToken(StringPool.Get(-339624554)).Where(AddressOf IsVideoEntry).Take(1).ElementAtOrDefault(0).SelectToken(StringPool.Get(-339624518)).ToString()
                            published = info.SelectToken(StringPool.Get(-339624554)).Where(AddressOf IsDateEntry).Take(1).ElementAtOrDefault(0).SelectToken(StringPool.Get(-339624844)).ToString()
                        Catch
                        End Try

                        Dim length As TimeSpan = Nothing
                        Try
                            ' Two exact pooled formats are accepted. On failure length stays
                            ' TimeSpan.Zero, because Nothing assigned to a structure is its
                            ' default value.
                            length = TimeSpan.ParseExact(match.Groups(StringPool.Get(-339628636)).Value.Trim(), {StringPool.Get(-339624947), StringPool.Get(-339624902)}, WebHelper.Culture)
                        Catch
                        End Try

                        ' Date.MinValue marks an unknown date. Date.Parse uses the current culture
                        ' here, because no provider is given.
                        Dim item As New ProgramItem With {
                            .BaseUrl = e.BaseUrl,
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339650895)).Value.Trim()),
                            .Text = .Title,
                            .Url = match.Groups(StringPool.Get(-339651595)).Value.Trim(),
                            .Id = videoId,
                            .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value.Trim(),
                            .AirDate = If(published IsNot Nothing, Date.Parse(published), Date.MinValue),
                            .Description = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339651782)).Value.Trim()),
                            .Duration = length}

                        ' The MinValue marker decides between a full row and a row with empty date
                        ' and description columns.
                        If item.AirDate <> Date.MinValue Then
                            Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                            dateChars(0) = Char.ToUpper(dateChars(0))
                            item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                        Else
                            item.SubItems.AddRange({item.Title, String.Empty, String.Empty})
                        End If
                        item.ToolTipText = item.Description
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next
                    pageNumber += 1
                Loop

            ' Task 24 reads one page, checks a pooled marker, and deduplicates entries by trimmed
            ' link. It then fetches a detail page for each entry to get the broadcast date.
            Case 24

                e.Address = Globals.Task24Address
                html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task24Paths(CInt(sourceId))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                ' An empty page skips the branch. A page without the pooled marker ends the call.
                If Not String.IsNullOrEmpty(html) Then
                    If Not html.Contains(StringPool.Get(-339624913)) Then Exit Sub

                    Dim matches As MatchCollection = Regex.Matches(html, Globals.Task24Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    Dim seenUrls As New List(Of String)
                    For Each match As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        If seenUrls.Contains(match.Groups(StringPool.Get(-339651595)).Value.Trim()) Then Continue For
                        seenUrls.Add(match.Groups(StringPool.Get(-339651595)).Value.Trim())

                        ' The captured title is split on a pooled separator. The first part
                        ' becomes the show name. Only when there are exactly two parts is the
                        ' second appended as the episode. Each part is cleaned, HTML-decoded,
                        ' lower-cased and given an upper-case first letter.
                        Dim parts As String() = match.Groups(StringPool.Get(-339650895)).Value.Split({StringPool.Get(-339624741)}, StringSplitOptions.RemoveEmptyEntries)
                        Dim showName As String = WebUtility.HtmlDecode(Regex.Replace(parts(0), StringPool.Get(-339629742), String.Empty)).Trim()
                        Dim nameChars As Char() = showName.ToLower().ToCharArray()
                        nameChars(0) = Char.ToUpper(nameChars(0))
                        showName = New String(nameChars)
                        If parts.Count() = 2 Then
                            Dim episode As String = WebUtility.HtmlDecode(Regex.Replace(parts(1), StringPool.Get(-339629742), String.Empty)).Trim()
                            If Not String.IsNullOrEmpty(episode) Then
                                nameChars = episode.ToLower().ToCharArray()
                                nameChars(0) = Char.ToUpper(nameChars(0))
                                showName = String.Concat(showName, StringPool.Get(-339651619), New String(nameChars))
                            End If
                        End If

                        Dim item As New ProgramItem With {
                            .BaseUrl = e.BaseUrl,
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = showName,
                            .Description = match.Groups(StringPool.Get(-339651782)).Value.Trim(),
                            .Url = match.Groups(StringPool.Get(-339624756)).Value.Trim(),
                            .InfoUrl = match.Groups(StringPool.Get(-339651595)).Value.Trim(),
                            .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value.Trim()}

                        ' The detail request appends a pooled suffix to InfoUrl and does not use
                        ' the proxy. An empty or failed response leaves the date column empty.
                        html = WebHelper.Download(String.Concat(item.InfoUrl, StringPool.Get(-339624705)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                        Dim dateChars As Char() = Nothing
                        If Not String.IsNullOrEmpty(html) Then
                            Dim broadcast As Match = Regex.Match(html, StringPool.Get(-339624722), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                            ' Date.TryParse without a provider uses the current culture and sets
                            ' AirDate to Date.MinValue on failure. Groups 2 and 3 then add hours
                            ' and minutes.
                            Date.TryParse(broadcast.Groups(1).Value, item.AirDate)
                            item.AirDate = item.AirDate.AddHours(CDbl(broadcast.Groups(2).Value))
                            item.AirDate = item.AirDate.AddMinutes(CDbl(broadcast.Groups(3).Value))
                            dateChars = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                            dateChars(0) = Char.ToUpper(dateChars(0))
                        End If
                        item.SubItems.AddRange({item.Title, If(dateChars IsNot Nothing, New String(dateChars), String.Empty), item.Description})
                        item.ToolTipText = item.Description
                        item.Text = item.Title
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next
                End If

            ' Tasks 68, 52 and 100 do not parse pages in this method. They start one PageWorker
            ' per page with its URL and pattern, and the attached DoWork and completion handlers
            ' do the work.
            Case 68

                If Globals.Task68Paths.Count = 0 Then Exit Sub
                e.Address = StringPool.Get(-339670841)
                e.TotalItems = Globals.Task68Totals(CInt(sourceId))
                ' PageCount is TotalItems / 12 rounded up, and BatchCount is PageCount / BatchSize
                ' rounded up, plus one. With TotalItems 30 and a BatchSize of 2: 2.5 rounds to 3
                ' pages, 1.5 rounds to 2, and adding one gives 3 batches.
                e.PageCount = CUInt(Math.Ceiling(e.TotalItems / 12))
                e.BatchCount = CUInt(Math.Ceiling(e.PageCount / BatchSize) + 1)

                For batch As UInteger = 1 To e.BatchCount
                    e.FinishedCount = 0
                    ' FinishedCount and BatchDone are reset before any worker of the batch starts,
                    ' so nothing from the previous batch carries over.
                    e.BatchDone.Reset()
                    ' Batch b covers pages (b - 1) * BatchSize + 1 to b * BatchSize; with a
                    ' BatchSize of 2, batch 3 covers pages 5 and 6. The range is not capped at
                    ' PageCount.
                    For pageNumber As UInteger = batch * BatchSize - BatchSize + 1 To batch * BatchSize
                        ' This Exit Select returns while workers from the current batch may still
                        ' be running, without waiting on BatchDone.
                        If e.CancellationPending Then Exit Select
                        pageWorker = New PageWorker With {
                            .Parent = e,
                            .PageNumber = pageNumber,
                            .Url = String.Format(StringPool.Get(-339624793), e.BaseUrl, Globals.Task68Paths(CInt(sourceId)), pageNumber),
                            .Pattern = Globals.Task68Pattern}
                        ' Both handlers are attached before RunWorkerAsync, so they are in place
                        ' before the worker can start or finish.
                        AddHandler pageWorker.DoWork, AddressOf CatalogPage_DoWork
                        AddHandler pageWorker.RunWorkerCompleted, AddressOf CatalogPage_RunWorkerCompleted
                        pageWorker.RunWorkerAsync()
                    Next
                    ' This thread blocks here until BatchDone is set. The next batch starts only
                    ' after that.
                    e.BatchDone.WaitOne()
                    ' After each wait, cancellation stops the next batch from starting.
                    If e.CancellationPending Then Exit For
                Next

            ' Task 48 requests pages by index from 0 with no fixed end. It stops on cancellation,
            ' on an empty download, or when the extracted fragment starts with a pooled marker.
            Case 48

                If Globals.Task48Paths.Count = 0 Then Exit Sub
                e.Address = Globals.Task48Address
                Dim pageIndex As Integer = 0
                Do
                    If Not e.IsBusy Or e.CancellationPending Then Exit Do
                    html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task48Paths(CInt(sourceId)), StringPool.Get(-339624173), CStr(pageIndex)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    ' The listing sits in group 1 of a pooled pattern. Regex.Unescape turns its
                    ' escape sequences back into characters before the listing is matched.
                    html = Regex.Match(html, StringPool.Get(-339624186), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                    html = Regex.Unescape(html).Trim()
                    If html.StartsWith(StringPool.Get(-339624160)) Then Exit Do

                    Dim matches As MatchCollection = Regex.Matches(html, Globals.Task48Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    For Each match As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        Dim item As New ProgramItem With {
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339650895)).Value),
                            .BaseUrl = e.BaseUrl,
                            .Url = String.Concat(e.BaseUrl, match.Groups(StringPool.Get(-339651595)).Value),
                            .Description = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339651782)).Value.Trim()),
                            .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value}
                        ' dateText is built from the link's date part (group 1 of a pooled
                        ' pattern, with dashes turned into slashes), a pooled separator, a time
                        ' taken from the date group, and a pooled suffix.
                        dateText = String.Concat(Regex.Match(match.Groups(StringPool.Get(-339651595)).Value, StringPool.Get(-339623996)).Groups(1).Value.Replace("-"c, "/"c), StringPool.Get(-339641650), Regex.Match(match.Groups(StringPool.Get(-339651589)).Value.Trim(), StringPool.Get(-339623961)).Groups(1).Value, StringPool.Get(-339624034))
                        Try
                            item.AirDate = Date.Parse(dateText, WebHelper.Culture)
                        Catch ex As Exception
                        End Try
                        dateText = item.AirDate.ToString(LongDateFormat, WebHelper.Culture)
                        Dim dateChars As Char() = dateText.ToCharArray()
                        dateChars(0) = Char.ToUpper(dateChars(0))
                        item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                        item.Text = item.SubItems(1).Text
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next
                    pageIndex += 1
                Loop

            ' Task 84 walks categories, then the series in each category, then the episodes of
            ' each series. It reports the episodes when a series has them, and the series itself
            ' otherwise.
            Case 84

                e.Address = Globals.Task84Address
                html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339624060)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Select

                ' The whole walk is inside one Try with an empty Catch. Any failure ends the
                ' branch quietly, and items already reported stay.
                Try
                    Dim root As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(html)
                    ' Passing Nothing as the out argument makes TryGetValue serve only as a key
                    ' test.
                    If Not root.TryGetValue(StringPool.Get(-339624368), Nothing) Then Exit Select

                    For Each category As JObject In root(StringPool.Get(-339624368))
                        ' A category without an id field ends the whole call, not just this
                        ' category.
                        If Not category.TryGetValue(StringPool.Get(-339651264), Nothing) Then Exit Sub

                        ' The category and series requests do not use the proxy.
                        html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339624379), category(StringPool.Get(-339651264)).ToString()), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                        Dim shows As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(html)
                        If Not shows.TryGetValue(StringPool.Get(-339624368), Nothing) Then Continue For

                        For Each series As JObject In shows(StringPool.Get(-339624368))
                            html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339624441), series(StringPool.Get(-339651264)).ToString()), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                            Dim episodes As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(html)

                            ' When the episode list key exists, every episode is reported and
                            ' Continue For moves on to the next series. The series-level item is
                            ' built only for series without that key.
                            If episodes.TryGetValue(StringPool.Get(-339624368), Nothing) Then
                                For Each episode As JObject In episodes(StringPool.Get(-339624368))
                                    ' CType from String to Char() copies the string's characters.
                                    ' The lower-cased name gets an upper-case first letter, and
                                    ' the title adds a second field after a pooled separator.
                                    Dim nameChars As Char() = CType(episode(StringPool.Get(-339624229)).ToString().ToLower(), Char())
                                    nameChars(0) = Char.ToUpper(nameChars(0))
                                    title = String.Concat(New String(nameChars), StringPool.Get(-339651619), episode(StringPool.Get(-339624248)).ToString())
                                    Dim published As String = CStr(episode(StringPool.Get(-339628798)))

                                    Dim item As New ProgramItem With {
                                        .ChannelId = CUInt(Globals.ItemGroup),
                                        .Title = title,
                                        .Description = CStr(episode(StringPool.Get(-339651782))),
                                        .Id = CStr(episode(StringPool.Get(-339651264))),
                                        .Url = String.Concat(e.BaseUrl, StringPool.Get(-339624196), .Id),
                                        .MediaUrl = CStr(episode(StringPool.Get(-339624212))),
                                        .Duration = TimeSpan.Parse(CStr(episode(StringPool.Get(-339628636)))),
                                        .ImageUrl = CStr(episode.Value(Of JArray)(StringPool.Get(-339628557))(0))}

                                    ' When a nested pooled object is present, its title is
                                    ' appended. Its id, description, media link and publish date
                                    ' replace the episode's own values.
                                    If episode(StringPool.Get(-339624289)) IsNot Nothing Then
                                        item.Title &= String.Concat(StringPool.Get(-339651619), episode(StringPool.Get(-339624289))(StringPool.Get(-339624248)).ToString())
                                        item.Id = CStr(episode(StringPool.Get(-339624289))(StringPool.Get(-339651264)))
                                        item.Description = CStr(episode(StringPool.Get(-339624289))(StringPool.Get(-339651782)))
                                        item.MediaUrl = CStr(episode(StringPool.Get(-339624289))(StringPool.Get(-339624212)))
                                        published = CStr(episode(StringPool.Get(-339624289))(StringPool.Get(-339628798)))
                                    End If

                                    item.SubItems.Add(item.Title)
                                    ' The date column gets a capitalised short date. It gets an
                                    ' empty string if the publish date is missing or fails to
                                    ' parse.
                                    Try
                                        item.AirDate = Date.Parse(published)
                                        nameChars = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture).ToCharArray()
                                        nameChars(0) = Char.ToUpper(nameChars(0))
                                        item.SubItems.Add(New String(nameChars))
                                    Catch
                                        item.SubItems.Add(String.Empty)
                                    End Try

                                    nameChars = episode(StringPool.Get(-339624318)).ToString().ToLower().ToCharArray()
                                    nameChars(0) = Char.ToUpper(nameChars(0))
                                    ' CallByName calls the SubItems member named by a pooled
                                    ' string, through late binding. It passes a capitalised field,
                                    ' followed by a pooled separator and the description when a
                                    ' description exists.
                                    CallByName(item.SubItems, StringPool.Get(-339624269), CallType.Method, New String(nameChars) & IIf(Not String.IsNullOrEmpty(item.Description), String.Concat(StringPool.Get(-339651619), item.Description), String.Empty))
                                    item.ToolTipText = item.Description
                                    item.Text = item.SubItems(1).Text
                                    item.HasTime = False
                                    e.ReportProgress(0, item)
                                    e.ItemCount += 1
                                Next
                                Continue For
                            End If

                            ' For a series without episodes, the same steps build a single item
                            ' from the series' own fields.
                            Dim seriesChars As Char() = CType(series(StringPool.Get(-339624248)).ToString().ToLower(), Char())
                            seriesChars(0) = Char.ToUpper(seriesChars(0))
                            title = New String(seriesChars)
                            Dim seriesPublished As String = CStr(series(StringPool.Get(-339628798)))

                            Dim seriesItem As New ProgramItem With {
                                .ChannelId = CUInt(Globals.ItemGroup),
                                .Title = title,
                                .Description = CStr(series(StringPool.Get(-339651782))),
                                .Id = CStr(series(StringPool.Get(-339651264))),
                                .Url = String.Concat(e.BaseUrl, StringPool.Get(-339624196), .Id),
                                .MediaUrl = CStr(series(StringPool.Get(-339624212))),
                                .Duration = TimeSpan.Parse(CStr(series(StringPool.Get(-339628636)))),
                                .ImageUrl = CStr(series.Value(Of JArray)(StringPool.Get(-339628557))(0))}

                            If series(StringPool.Get(-339624289)) IsNot Nothing Then
                                seriesItem.Title &= String.Concat(StringPool.Get(-339651619), series(StringPool.Get(-339624289))(StringPool.Get(-339624248)).ToString())
                                seriesItem.Id = CStr(series(StringPool.Get(-339624289))(StringPool.Get(-339651264)))
                                seriesItem.Description = CStr(series(StringPool.Get(-339624289))(StringPool.Get(-339651782)))
                                seriesItem.MediaUrl = CStr(series(StringPool.Get(-339624289))(StringPool.Get(-339624212)))
                                seriesPublished = CStr(series(StringPool.Get(-339624289))(StringPool.Get(-339628798)))
                            End If

                            seriesItem.SubItems.Add(seriesItem.Title)
                            Try
                                seriesItem.AirDate = Date.Parse(seriesPublished)
                                seriesChars = seriesItem.AirDate.ToString(ShortDateFormat, WebHelper.Culture).ToCharArray()
                                seriesChars(0) = Char.ToUpper(seriesChars(0))
                                seriesItem.SubItems.Add(New String(seriesChars))
                            Catch
                                seriesItem.SubItems.Add(String.Empty)
                            End Try

                            seriesChars = series(StringPool.Get(-339624318)).ToString().ToLower().ToCharArray()
                            seriesChars(0) = Char.ToUpper(seriesChars(0))
                            CallByName(seriesItem.SubItems, StringPool.Get(-339624269), CallType.Method, New String(seriesChars) & IIf(Not String.IsNullOrEmpty(seriesItem.Description), String.Concat(StringPool.Get(-339651619), seriesItem.Description), String.Empty))
                            seriesItem.ToolTipText = seriesItem.Description
                            seriesItem.Text = seriesItem.SubItems(1).Text
                            seriesItem.HasTime = False
                            e.ReportProgress(0, seriesItem)
                            e.ItemCount += 1
                        Next
                    Next
                Catch
                End Try

            ' Task 100 reads the show page for a show id and a token, then hands page ranges to
            ' PageWorker batches.
            Case 100

                e.Address = Globals.Task100Address
                ' The Task100Shows entry is split on "^": part 0 is the site and part 1 is the
                ' show path.
                Dim showPath As String = Globals.Task100Shows(CInt(sourceId)).Split("^"c)(1)
                Dim showSite As String = Globals.Task100Shows(CInt(sourceId)).Split("^"c)(0)
                html = WebHelper.Download(String.Concat(StringPool.Get(-339624263), showSite, StringPool.Get(-339625639), showPath), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Select

                ' Both values are group 1 of pooled patterns. A missing match gives an empty
                ' string, which is still placed into the later URLs.
                Dim showId As String = Regex.Match(html, StringPool.Get(-339625612)).Groups(1).Value
                Dim token As String = Regex.Match(html, StringPool.Get(-339625627), RegexOptions.IgnoreCase).Groups(1).Value

                html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339625704), showPath, StringPool.Get(-339625477), showId, StringPool.Get(-339625493), token), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                ' The page count is the last match of a pooled pattern in the first listing page.
                ' Unlike tasks 68 and 52, no extra batch is added: 7 pages with a BatchSize of 3
                ' give 3 batches, covering pages 1 to 9.
                e.PageCount = CUInt(Regex.Match(html, StringPool.Get(-339625594), RegexOptions.RightToLeft).Groups(1).Value)
                e.BatchCount = CUInt(Math.Ceiling(e.PageCount / BatchSize))

                For batch As UInteger = 1 To e.BatchCount
                    e.FinishedCount = 0
                    e.BatchDone.Reset()
                    ' This loop does not check cancellation while starting workers. The check
                    ' comes after each batch's wait.
                    For pageNumber As UInteger = batch * BatchSize - BatchSize + 1 To batch * BatchSize
                        pageWorker = New PageWorker With {
                            .Parent = e,
                            .PageNumber = pageNumber,
                            .Url = String.Concat(e.BaseUrl, StringPool.Get(-339625704), showPath, StringPool.Get(-339625477), showId, StringPool.Get(-339632040), CStr(pageNumber), StringPool.Get(-339625550), token),
                            .Pattern = Globals.Task100Pattern}
                        AddHandler pageWorker.DoWork, AddressOf ShowPage_DoWork
                        AddHandler pageWorker.RunWorkerCompleted, AddressOf ShowPage_RunWorkerCompleted
                        pageWorker.RunWorkerAsync()
                    Next
                    e.BatchDone.WaitOne()
                    If e.CancellationPending Then Exit For
                Next

            ' Task 101 pages from 1 and deduplicates twice: by id, and by a key made of the title
            ' plus image path parts. It stops at lastPage, at page 300 for sourceId 0, when a
            ' pooled marker is absent, or on cancellation.
            Case 101

                e.Address = Globals.Task101Address
                Dim pageNumber As Integer = 1
                Dim seenIds As New List(Of String)
                Dim seenKeys As New List(Of String)
                Do
                    If Not e.IsBusy Or e.CancellationPending Then Exit Do
                    html = WebHelper.Download(String.Concat(e.BaseUrl, Globals.Task101Paths(CInt(sourceId)), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub

                    Dim lastPage As Integer = 1
                    Try
                        ' lastPage is the last match of a pooled pattern. If that value does not
                        ' convert, lastPage stays 1.
                        lastPage = CInt(Regex.Match(html, StringPool.Get(-339625562), RegexOptions.IgnoreCase Or RegexOptions.RightToLeft).Groups(1).Value)
                    Catch
                    End Try

                    If Not html.Contains(StringPool.Get(-339625895)) Then Exit Do

                    Dim matches As MatchCollection = Regex.Matches(html, Globals.Task101Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    For Each match As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        If Not seenIds.Contains(match.Groups(StringPool.Get(-339628171)).Value) Then
                            seenIds.Add(match.Groups(StringPool.Get(-339628171)).Value)
                            ' The image link is split on "/". Parts 1 to 5 form both the second
                            ' deduplication key and the AirDate (year, month, day, hour, minute),
                            ' so the link needs at least six segments.
                            Dim imageParts As String() = match.Groups(StringPool.Get(-339651645)).Value.Split("/"c)
                            Dim length As String = match.Groups(StringPool.Get(-339628636)).Value

                            If Not seenKeys.Contains(String.Concat(match.Groups(StringPool.Get(-339650895)).Value, imageParts(1), imageParts(2), imageParts(3), imageParts(4), imageParts(5))) Then
                                seenKeys.Add(String.Concat(match.Groups(StringPool.Get(-339650895)).Value, imageParts(1), imageParts(2), imageParts(3), imageParts(4), imageParts(5)))

                                ' A duration that matches a pooled pattern and whose first field
                                ' exceeds 59 is rewritten into three fields joined by a pooled
                                ' separator. For example, "75:30" becomes 1 hour, 15 minutes and
                                ' "30".
                                If Regex.IsMatch(length, StringPool.Get(-339625905)) Then
                                    If Convert.ToInt32(length.Split(":"c)(0)) > 59 Then
                                        Dim minutes As Integer = Convert.ToInt32(length.Split(":"c)(0))
                                        Dim hours As Integer = CInt(Math.Floor(minutes / 60))
                                        length = String.Concat(CStr(hours), StringPool.Get(-339668315), CStr(minutes - hours * 60), StringPool.Get(-339668315), length.Split(":"c)(1))
                                    End If
                                End If

                                ' Duration accepts four exact pooled formats. Description repeats
                                ' the HTML-decoded category.
                                Dim item As New ProgramItem With {
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .Title = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339650895)).Value),
                                    .Category = WebUtility.HtmlDecode(match.Groups(StringPool.Get(-339631864)).Value),
                                    .Id = match.Groups(StringPool.Get(-339628171)).Value,
                                    .BaseUrl = e.BaseUrl,
                                    .Url = String.Concat(e.BaseUrl, match.Groups(StringPool.Get(-339651595)).Value),
                                    .ImageUrl = String.Concat(e.BaseUrl, match.Groups(StringPool.Get(-339651645)).Value),
                                    .AirDate = New Date(CInt(imageParts(1)), CInt(imageParts(2)), CInt(imageParts(3)), CInt(imageParts(4)), CInt(imageParts(5)), 0),
                                    .Duration = TimeSpan.ParseExact(length, {StringPool.Get(-339625857), StringPool.Get(-339625873), StringPool.Get(-339624902), StringPool.Get(-339625954)}, WebHelper.Culture),
                                    .Description = .Category}

                                dateText = item.AirDate.ToString(LongDateFormat, WebHelper.Culture)
                                Dim dateChars As Char() = dateText.ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                                item.Text = item.Title
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            End If
                        End If
                    Next

                    ' sourceId 0 ignores lastPage and stops after page 300. Other ids stop once
                    ' pageNumber equals lastPage.
                    If (sourceId = 0 AndAlso pageNumber >= 300) OrElse (sourceId > 0 AndAlso pageNumber = lastPage) Then Exit Do
                    pageNumber += 1
                Loop

            ' Task 102 compares Task102Categories(sourceId) with a pooled value. When they differ,
            ' it crawls the site menu for the shows of the selected category. When they match, it
            ' reads that category straight from the API.
            Case 102

                e.Address = Globals.Task102Address
                If Globals.Task102Categories(CInt(sourceId)) <> StringPool.Get(-339652192) Then
                    html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339625982)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    ' The menu is a JSON array embedded in the page as group 1 of a pooled
                    ' pattern.
                    html = Regex.Match(html, StringPool.Get(-339625936)).Groups(1).Value

                    Dim menu As JArray = CType(JsonConvert.DeserializeObject(html), JArray)
                    ' Children().Children() flattens two levels of the array. IsInSelectedCategory
                    ' then keeps the tokens that belong to the sourceId.
                    Dim shows As List(Of JToken) = menu.Children().Children().Where(Function(entry) IsInSelectedCategory(entry, sourceId)).ToList()

                    For Each showToken As JToken In shows
                        html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339658156), showToken(StringPool.Get(-339625773)).ToString()), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        ' Each show has its own Try. A failure in one show's page, program id or
                        ' API call skips only that show.
                        Try
                            Dim programId As String = Regex.Match(html, StringPool.Get(-339625767)).Groups(1).Value
                            Dim program As JObject = CType(JsonConvert.DeserializeObject(WebHelper.Download(String.Concat(Globals.Task102ApiUrl, StringPool.Get(-339625741), programId), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)), JObject)

                            For Each video As JObject In program(StringPool.Get(-339652209))(StringPool.Get(-339625839))
                                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                                Dim underscores As Integer = 0
                                ' The number of underscores in a pooled field decides the date
                                ' shape. More than 4 reads the first 16 characters with one pooled
                                ' format and sets HasTime. Otherwise the first 10 characters are
                                ' read with another format. HasTime then selects the long or short
                                ' date column.
                                For Each ch As Char In video(StringPool.Get(-339625856)).ToString()
                                    If ch = "_"c Then underscores += 1
                                Next

                                Dim videoDate As Date
                                If underscores > 4 Then
                                    videoDate = Date.ParseExact(video(StringPool.Get(-339625856)).ToString().Substring(0, 16), StringPool.Get(-339625806), WebHelper.Culture)
                                Else
                                    videoDate = Date.ParseExact(video(StringPool.Get(-339625856)).ToString().Substring(0, 10), StringPool.Get(-339625811), WebHelper.Culture)
                                End If

                                ' Restricted comes from a flag on the program, so every video of a
                                ' program shares it. Duration is read in milliseconds.
                                Dim item As New ProgramItem With {
                                    .BaseUrl = e.BaseUrl,
                                    .ChannelId = CUInt(Globals.ItemGroup),
                                    .Category = video(StringPool.Get(-339652169)).ToString(),
                                    .Title = String.Concat(video(StringPool.Get(-339625126)).ToString(), StringPool.Get(-339641650), video(StringPool.Get(-339625141)).ToString()),
                                    .AirDate = videoDate,
                                    .HasTime = (underscores > 4),
                                    .ImageUrl = video(StringPool.Get(-339625118)).ToString(),
                                    .Url = String.Concat(e.BaseUrl, video(StringPool.Get(-339625773)).ToString()),
                                    .Id = video(StringPool.Get(-339625187)).ToString(),
                                    .StreamId = video(StringPool.Get(-339652165)).ToString(),
                                    .Duration = TimeSpan.FromMilliseconds(CDbl(video(StringPool.Get(-339625213)).ToString())),
                                    .Description = video(StringPool.Get(-339625164)).ToString(),
                                    .Restricted = CBool(program(StringPool.Get(-339652209))(StringPool.Get(-339625182))(StringPool.Get(-339625003)))}

                                If item.HasTime Then
                                    dateText = item.AirDate.ToString(LongDateFormat, WebHelper.Culture)
                                Else
                                    dateText = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture)
                                End If
                                Dim dateChars As Char() = dateText.ToCharArray()
                                dateChars(0) = Char.ToUpper(dateChars(0))
                                ' The third column is the category, followed by a pooled separator
                                ' and the description only when the description is non-empty.
                                item.SubItems.AddRange({item.Title, New String(dateChars), String.Concat(item.Category, If(Not String.IsNullOrEmpty(item.Description), String.Concat(StringPool.Get(-339651619), item.Description), Nothing))})
                                item.Text = item.Title
                                e.ReportProgress(0, item)
                                e.ItemCount += 1
                            Next
                        Catch
                        End Try
                    Next
                Else
                    ' Here each catalog entry supplies the program id through a pooled field, so
                    ' no show pages are downloaded.
                    html = WebHelper.Download(String.Concat(Globals.Task102ApiUrl, Globals.Task102Categories(CInt(sourceId))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub

                    Dim catalog As JObject = CType(JsonConvert.DeserializeObject(html), JObject)
                    For Each entry As JObject In catalog(StringPool.Get(-339652209))
                        html = WebHelper.Download(String.Concat(Globals.Task102ApiUrl, StringPool.Get(-339625741), entry(StringPool.Get(-339652165)).ToString()), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        Dim program As JObject = CType(JsonConvert.DeserializeObject(html), JObject)

                        For Each video As JObject In program(StringPool.Get(-339652209))(StringPool.Get(-339625839))
                            If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                            Dim underscores As Integer = 0
                            For Each ch As Char In video(StringPool.Get(-339625856)).ToString()
                                underscores += If(ch = "_"c, 1, 0)
                            Next

                            Dim videoDate As Date
                            If underscores > 4 Then
                                videoDate = Date.ParseExact(video(StringPool.Get(-339625856)).ToString().Substring(0, 16), StringPool.Get(-339625806), WebHelper.Culture)
                            Else
                                videoDate = Date.ParseExact(video(StringPool.Get(-339625856)).ToString().Substring(0, 10), StringPool.Get(-339625811), WebHelper.Culture)
                            End If

                            Dim item As New ProgramItem With {
                                .BaseUrl = e.BaseUrl,
                                .ChannelId = CUInt(Globals.ItemGroup),
                                .Category = video(StringPool.Get(-339652169)).ToString(),
                                .Title = String.Concat(video(StringPool.Get(-339625126)).ToString(), StringPool.Get(-339641650), video(StringPool.Get(-339625141)).ToString()),
                                .AirDate = videoDate,
                                .HasTime = (underscores > 4),
                                .ImageUrl = video(StringPool.Get(-339625118)).ToString(),
                                .Url = String.Concat(e.BaseUrl, video(StringPool.Get(-339625773)).ToString()),
                                .Id = video(StringPool.Get(-339625187)).ToString(),
                                .StreamId = video(StringPool.Get(-339652165)).ToString(),
                                .Duration = TimeSpan.FromMilliseconds(CDbl(video(StringPool.Get(-339625213)).ToString())),
                                .Description = video(StringPool.Get(-339625164)).ToString(),
                                .Restricted = CBool(program(StringPool.Get(-339652209))(StringPool.Get(-339625182))(StringPool.Get(-339625003)))}

                            If item.HasTime Then
                                dateText = item.AirDate.ToString(LongDateFormat, WebHelper.Culture)
                            Else
                                dateText = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture)
                            End If
                            Dim dateChars As Char() = dateText.ToCharArray()
                            dateChars(0) = Char.ToUpper(dateChars(0))
                            item.SubItems.AddRange({item.Title, New String(dateChars), String.Concat(item.Category, If(Not String.IsNullOrEmpty(item.Description), String.Concat(StringPool.Get(-339651619), item.Description), Nothing))})
                            item.Text = item.Title
                            e.ReportProgress(0, item)
                            e.ItemCount += 1
                        Next
                    Next
                End If

            ' Task 103 reads one JSON list per Task103Paths entry. It prefixes every title with
            ' the Task103Names entry for the same sourceId.
            Case 103

                e.Address = Globals.Task103Address
                If Not e.IsBusy Or e.CancellationPending Then Exit Select

                html = WebHelper.Download(String.Concat(StringPool.Get(-339625024), Globals.Task103Paths(CInt(sourceId)), StringPool.Get(-339652327)), Nothing, StringPool.Get(-339652488), {StringPool.Get(-339652586), StringPool.Get(-339652581)}, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub
                Dim root As JObject = CType(JsonConvert.DeserializeObject(html), JObject)

                For Each video As JObject In root(StringPool.Get(-339652574))
                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                    ' Description is HTML-decoded first and then stripped with the shared pooled
                    ' pattern. Url appends the title field to BaseUrl after a pooled segment.
                    Dim item As New ProgramItem With {
                        .BaseUrl = e.BaseUrl,
                        .ChannelId = CUInt(Globals.ItemGroup),
                        .Title = String.Concat(Globals.Task103Names(CInt(sourceId)), StringPool.Get(-339651619), video(StringPool.Get(-339651736)).ToString()),
                        .Text = .Title,
                        .AirDate = Date.Parse(video(StringPool.Get(-339624982)).ToString(), WebHelper.Culture),
                        .Url = String.Concat(.BaseUrl, StringPool.Get(-339625064), video(StringPool.Get(-339651736)).ToString()),
                        .Id = video(StringPool.Get(-339625029)).ToString(),
                        .ImageUrl = video(StringPool.Get(-339625042)).ToString(),
                        .Description = Regex.Replace(WebUtility.HtmlDecode(video(StringPool.Get(-339651782)).ToString()), StringPool.Get(-339629742), String.Empty)}
                    Dim dateChars As Char() = item.AirDate.ToString(LongDateFormat, WebHelper.Culture).ToCharArray()
                    dateChars(0) = Char.ToUpper(dateChars(0))
                    item.SubItems.AddRange({item.Title, New String(dateChars), item.Description})
                    e.ReportProgress(0, item)
                    e.ItemCount += 1
                Next

            ' Task 85 pages from 1. It stops on an empty page, or when the current page is the
            ' last one announced by the page itself.
            Case 85

                e.Address = Globals.Task85Address
                If Not e.IsBusy Or e.CancellationPending Then Exit Select

                Dim pageNumber As Integer = 1
                Do
                    html = WebHelper.Download(String.Concat(e.BaseUrl, StringPool.Get(-339625378), Globals.Task85Paths(CInt(sourceId)), StringPool.Get(-339625354), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Do
                    ' Only the text before the first pooled separator is searched. Because of
                    ' RemoveEmptyEntries, a page that begins with the separator uses the text
                    ' after it instead.
                    html = html.Split({StringPool.Get(-339625375)}, StringSplitOptions.RemoveEmptyEntries)(0)

                    Dim matches As MatchCollection = Regex.Matches(html, Globals.Task85Pattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    For Each match As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                        Dim item As New ProgramItem With {
                            .BaseUrl = e.BaseUrl,
                            .ChannelId = CUInt(Globals.ItemGroup),
                            .Title = match.Groups(StringPool.Get(-339650895)).Value.Trim(),
                            .Text = .Title,
                            .HasTime = False,
                            .Url = String.Concat(.BaseUrl, match.Groups(StringPool.Get(-339651595)).Value),
                            .ImageUrl = match.Groups(StringPool.Get(-339651645)).Value}

                        Dim broadcastDate As Date = Nothing
                        Try
                            ' If the date text does not parse, a pooled replacement is applied,
                            ' the current year is appended, and the text is parsed again.
                            broadcastDate = Date.Parse(match.Groups(StringPool.Get(-339651589)).Value, WebHelper.Culture)
                        Catch
                            broadcastDate = Date.Parse(String.Concat(match.Groups(StringPool.Get(-339651589)).Value.Replace(StringPool.Get(-339625456), StringPool.Get(-339625465)), CStr(Now.Year)), WebHelper.Culture)
                        End Try
                        item.AirDate = broadcastDate

                        Try
                            ' Duration is in minutes. A non-numeric value leaves it unset.
                            item.Duration = TimeSpan.FromMinutes(CDbl(match.Groups(StringPool.Get(-339628636)).Value))
                        Catch
                        End Try

                        Dim dateChars As Char() = item.AirDate.ToString(ShortDateFormat, WebHelper.Culture).ToCharArray()
                        dateChars(0) = Char.ToUpper(dateChars(0))
                        item.SubItems.AddRange({item.Title, New String(dateChars), String.Empty})
                        e.ReportProgress(0, item)
                        e.ItemCount += 1
                    Next

                    ' The last page number is the last match of a pooled pattern. When that number
                    ' is missing or not numeric, the loop ends after this page.
                    Try
                        Dim lastPage As Integer = CInt(Regex.Match(html, StringPool.Get(-339625462), RegexOptions.RightToLeft).Groups(1).Value)
                        If pageNumber = lastPage Then Exit Do
                    Catch ex As Exception
                        Exit Do
                    End Try
                    pageNumber += 1
                Loop

            ' Task 52 uses the same batch scheme as task 68. Its URLs are the Task52Urls entry, a
            ' pooled segment and the page number, and the list-page handlers do the work.
            Case 52

                e.Address = StringPool.Get(-339670841)
                e.TotalItems = Globals.Task52Totals(CInt(sourceId))
                e.PageCount = CUInt(Math.Ceiling(e.TotalItems / 12))
                ' The extra batch is included here too. For example, 25 items give 3 pages (25 /
                ' 12 rounded up), and with a BatchSize of 5 that is one batch plus one, so 2.
                e.BatchCount = CUInt(Math.Ceiling(e.PageCount / BatchSize) + 1)

                For batch As UInteger = 1 To e.BatchCount
                    e.FinishedCount = 0
                    e.BatchDone.Reset()
                    For pageNumber As UInteger = batch * BatchSize - BatchSize + 1 To batch * BatchSize
                        ' Cancellation while workers are being started leaves the whole Select
                        ' without waiting on BatchDone.
                        If e.CancellationPending Then Exit Select
                        pageWorker = New PageWorker With {
                            .Parent = e,
                            .PageNumber = pageNumber,
                            .Url = String.Concat(Globals.Task52Urls(CInt(sourceId)), StringPool.Get(-339632040), CStr(pageNumber)),
                            .Pattern = Globals.Task52Pattern}
                        AddHandler pageWorker.DoWork, AddressOf ListPage_DoWork
                        AddHandler pageWorker.RunWorkerCompleted, AddressOf ListPage_RunWorkerCompleted
                        pageWorker.RunWorkerAsync()
                    Next
                    ' Each batch waits for BatchDone before the next batch's workers are started.
                    e.BatchDone.WaitOne()
                    If e.CancellationPending Then Exit For
                Next

        End Select
    End Sub

End Class
