' Builds the programme lists shown for each source. ProcessRequest runs as a background worker's
' work routine: it reads e.ChannelId and e.SubIndex and takes one branch, which downloads a
' listing from a SQLite catalog, a JSON API, an XML feed or an HTML page. Most branches turn each
' entry into a ChannelListItem, fill its fields and three display sub-items, pass it to
' e.ReportProgress(0, item) and then raise e.ItemCount, so items reach the caller one at a time
' while the download is still running. URLs, JSON keys, XPath queries, regex patterns and date
' formats come from TextResources.GetText and the AppData and AppConfig tables, and e.SubIndex
' picks the entry in those tables. Most branches set e.BaseUrl first and copy it into each item's
' Comment2, and most item loops poll e.IsBusy and e.CancellationPending, so a stop request ends
' the listing and keeps the items already reported.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Data.SQLite
Imports Captvty.StreamProviders
Imports HtmlAgilityPack
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing. Results leave only through e.ReportProgress and through the counters and
    ''' BaseUrl written on e. An empty download or a missing top-level node ends a branch quietly
    ''' with nothing listed. Parse, cast and index errors that a branch does not catch itself
    ''' propagate out of this method. channelId chooses the source and subIndex the sub-list within
    ''' it. Both are copied into locals once at the start, so every branch works from the same
    ''' values.
    ''' </summary>
    Private Sub ProcessRequest(e As DownloadWorker, args As System.ComponentModel.DoWorkEventArgs)
        Dim channelId As UInteger = e.ChannelId
        Dim subIndex As UInteger = e.SubIndex
        ' Holds the last downloaded page or JSON text. Several branches share it, and each one
        ' assigns it before reading it.
        Dim html As String = Nothing
        ' Channel ids that match no Case fall through the Select, so the request finishes without
        ' reporting any item.
        Select Case channelId
            Case 1, 10, 11, 20
                Dim catalog As Object
                ' Chooses, for each of the four catalog-backed ids, the AppData value that becomes
                ' e.BaseUrl and the catalog name passed to the SQLite query. Channel 20 is the
                ' Case Else here, because the outer Case admits only 1, 10, 11 and 20.
                Select Case channelId
                    Case 1
                        e.BaseUrl = AppData.DefaultTitle
                        catalog = TextResources.GetText(-352526704)
                    Case 10
                        e.BaseUrl = AppData.ImageExtension
                        catalog = TextResources.GetText(-352526620)
                    Case 11
                        e.BaseUrl = AppData.ApiKey
                        catalog = TextResources.GetText(-352526638)
                    Case Else
                        e.BaseUrl = AppData.LanguageCode
                        catalog = TextResources.GetText(-352526632)
                End Select
                ' OpenCatalogCommand receives the catalog name and subIndex as an Integer. When it
                ' returns Nothing, the branch ends with an empty list. The nested Using blocks
                ' dispose the reader and the command on every exit path, including the
                ' cancellation Return inside the loop and the Return after it.
                Using conn As SQLiteCommand = WatStreamProvider.OpenCatalogCommand(CStr(catalog), CInt(subIndex))
                    If conn Is Nothing Then Return
                    Using rd As SQLiteDataReader = conn.ExecuteReader()
                        ' Columns are read by position, so the query behind the command must
                        ' return them in this order: text columns 0 to 4, a UTC DateTime at 5, an
                        ' integer second count at 6, and text columns 7 to 10. A NULL in any of
                        ' them makes the typed Get call throw.
                        While rd.Read
                            ' VB's Or evaluates both sides, and the loop stops when the worker is
                            ' no longer busy or a cancellation is pending. Items reported before
                            ' the stop stay in the list.
                            If Not e.IsBusy Or e.CancellationPending Then Return
                            Dim id As String = rd.GetString(0)
                            Dim name As String = rd.GetString(1)
                            Dim title As String = rd.GetString(2)
                            ' Removes every match of a resource pattern from the title before it
                            ' is shown, so the title is also the text that later sort and search
                            ' steps see.
                            title = Regex.Replace(title, TextResources.GetText(-352531102), String.Empty)
                            Dim date1S As String = rd.GetString(3)
                            Dim time As String = rd.GetString(4)
                            Dim datetime As DateTime = rd.GetDateTime(5)
                            ' The catalog stores times in UTC, and this shifts them into
                            ' AppConfig.ServerTimeZone. ConvertTimeFromUtc rejects a value whose
                            ' Kind is Local, so the reader must hand back a UTC or unspecified
                            ' DateTime.
                            datetime = TimeZoneInfo.ConvertTimeFromUtc(datetime, AppConfig.ServerTimeZone)
                            ' Column 6 holds whole seconds. For example, 5400 becomes a duration
                            ' of 1:30:00.
                            Dim dateA As TimeSpan = TimeSpan.FromSeconds(rd.GetInt32(6))
                            Dim dates As String = rd.GetString(7)
                            Dim url As String = rd.GetString(8)
                            Dim desc As String = rd.GetString(9)
                            Dim cat As String = rd.GetString(10)
                            ' Turns the stored image reference into a thumbnail URL requested at
                            ' 320 by 160 through the provider helper.
                            dates = WatStreamProvider.GetThumbnailUrl(dates, 320, 160)
                            Dim lvi As New ChannelListItem
                            lvi.Comment2 = e.BaseUrl
                            lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                            lvi.Text = title
                            lvi.Source2 = lvi.Text
                            lvi.Url2 = dates
                            lvi.Genre2 = cat
                            lvi.Created2 = datetime
                            lvi.Identifier2 = url
                            lvi.Title2 = desc
                            lvi.Subtitle2 = Nothing
                            lvi.Duration2 = dateA
                            lvi.Expanded2 = False
                            ' Spaces ranks 100 apart in arrival order. ItemCount is raised only
                            ' after reporting, so the first row gets 0, the second 100 and the
                            ' fourth 300.
                            lvi.Rank2 = CUInt(e.ItemCount * 100)
                            ' Formats the local date with the AppConfig.ProfilePath pattern in
                            ' Functions.Culture, then uppercases only the first character. For
                            ' example, a result starting "tue" becomes "Tue", and the rest of the
                            ' text is unchanged.
                            Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                            c(0) = Char.ToUpper(c(0))
                            ' Appends the three display columns (title, capitalised date, genre).
                            ' The other branches add sub-items in the same three-slot layout.
                            lvi.SubItems.AddRange(New String() {lvi.Text, New String(c), lvi.Genre2})
                            e.ReportProgress(0, lvi)
                            e.ItemCount += 1
                        End While
                        ' Leaves once the reader is exhausted. The Using blocks close the reader
                        ' and command before control returns.
                        Return
                    End Using
                End Using
            Case 2, 3, 5, 14, 19, 51
                ' Channel 5 with subIndex 10 has its own path: one page is scraped and its
                ' embedded JSON lists the items. All other ids in this Case go through the shared
                ' API URL built further down.
                If channelId = 5 AndAlso subIndex = 10 Then
                    html = Functions.GetSource(TextResources.GetText(-352531113), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    Dim jo As JObject
                    Dim items As JArray
                    Try
                        ' The JSON comes out in two stages. Group 1 of a regex over the page gives
                        ' an object, and one nested property of that object holds more JSON as
                        ' plain text, so it is converted with CStr and deserialized again to reach
                        ' the item array. Any failure in this chain is caught, including a regex
                        ' that does not match and leaves the text empty, and ends the branch with
                        ' no items.
                        jo = DirectCast(JsonConvert.DeserializeObject(Regex.Match(html, TextResources.GetText(-352531014)).Groups(1).Value), JObject)
                        items = DirectCast(DirectCast(JsonConvert.DeserializeObject(CStr(jo(TextResources.GetText(-352531047))(TextResources.GetText(-352530953)))), JObject)(TextResources.GetText(-352530973)), JArray)
                    Catch
                        Return
                    End Try
                    ' An empty array means there is nothing to list, so the branch stops before
                    ' creating any item.
                    If items.Count = 0 Then Exit Sub
                    For Each it As JObject In items
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        Dim lvi As New ChannelListItem
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = CStr(it(TextResources.GetText(-352573246)))
                        lvi.Url2 = CStr(it(TextResources.GetText(-352530992)))
                        lvi.Genre2 = CStr(it(TextResources.GetText(-352530980)))
                        ' Identifier2 is a fixed prefix plus the raw path token. Title2 keeps only
                        ' the last "/" segment of the same token, so "a/b/c" gives "c".
                        lvi.Identifier2 = String.Concat(TextResources.GetText(-352530993), it(TextResources.GetText(-352530430)).ToString())
                        ' Items from this path are created with Visible2 False.
                        lvi.Visible2 = False
                        lvi.Title2 = it(TextResources.GetText(-352530430)).ToString().Split("/"c).Last()
                        Try
                            ' When the date text cannot be parsed, the exception is ignored and
                            ' Created2 keeps the value the new item already had. The date column
                            ' is then formatted from that value.
                            lvi.Created2 = DateTime.Parse(CStr(it(TextResources.GetText(-352531413))), Functions.Culture)
                        Catch ex As Exception
                        End Try
                        ' This path formats the date with a pattern taken from TextResources
                        ' rather than AppConfig.ProfilePath.
                        Dim c() As Char = lvi.Created2.ToString(TextResources.GetText(-352580143), Functions.Culture).ToCharArray()
                        c(0) = Char.ToUpper(c(0))
                        lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                        lvi.ToolTipText = lvi.Source2
                        lvi.Text = lvi.SubItems(1).Text
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Next
                    Exit Sub
                End If
                ' The remaining ids in this Case share one JSON API. Each channel adds its own
                ' path to FranceTelevisions.ApiBaseUrl.
                e.BaseUrl = AppData.LogoFileName
                Dim listUrl As String = FranceTelevisions.ApiBaseUrl
                Select Case channelId
                    Case 2
                        listUrl &= TextResources.GetText(-352531429)
                    Case 3
                        ' For channel 3, subIndex values below 10 use the standard listing. Values
                        ' from 10 upward index AppData.ProgramTitles from zero, so subIndex 12
                        ' selects ProgramTitles(2).
                        If subIndex < 10 Then
                            listUrl &= TextResources.GetText(-352531451)
                        Else
                            listUrl = String.Concat(listUrl, TextResources.GetText(-352531337), AppData.ProgramTitles(CInt(subIndex - 10)))
                        End If
                    Case 5
                        listUrl &= TextResources.GetText(-352531354)
                    Case 14
                        listUrl &= TextResources.GetText(-352531376)
                    Case 19
                        listUrl &= TextResources.GetText(-352531390)
                    Case 51
                        listUrl &= TextResources.GetText(-352531380)
                End Select
                ' Only subIndex 1 to 9 adds a day filter. For example, channel 2 with subIndex 3
                ' gets a separator and AppData.DayLabels(3) appended. subIndex 0 and values of 10
                ' or more keep the URL unchanged.
                If subIndex > 0 AndAlso subIndex < 10 Then listUrl = String.Concat(listUrl, TextResources.GetText(-352530665), AppData.DayLabels(CInt(subIndex)))
                html = Functions.GetSource(listUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub
                ' The response must be a JSON object at the top level, or the DirectCast throws.
                ' The item array sits two keys down inside it.
                Dim json As JObject = DirectCast(JsonConvert.DeserializeObject(html), JObject)
                For Each item As JToken In json(TextResources.GetText(-352530684))(TextResources.GetText(-352530570))
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim serie As String = item(TextResources.GetText(-352530586)).ToString.Trim
                    Dim season As String = item(TextResources.GetText(-352530605)).ToString.Trim
                    ' Series and season get their own resource prefixes only when they are
                    ' non-empty, so a missing field adds no stray label.
                    If Not String.IsNullOrEmpty(serie) Then serie = String.Concat(TextResources.GetText(-352530595), serie)
                    If Not String.IsNullOrEmpty(season) Then season = String.Concat(TextResources.GetText(-352530612), season)
                    Dim title As String = item(TextResources.GetText(-352573246)).ToString.Trim
                    ' When either the series or the season is present, both (already prefixed) are
                    ' appended after one separator. Then a non-empty episode is appended after a
                    ' second separator. With all three fields empty, the title stays as delivered,
                    ' only trimmed.
                    If Not String.IsNullOrEmpty(serie) Or Not String.IsNullOrEmpty(season) Then title = String.Concat(title, TextResources.GetText(-352530500), serie, season)
                    Dim episode As String = item(TextResources.GetText(-352572468)).ToString.Trim
                    If Not String.IsNullOrEmpty(episode) Then title = String.Concat(title, TextResources.GetText(-352529583), episode)
                    ' The constructor takes the channel, title, two trimmed fields and two URLs
                    ' resolved against FranceTelevisions.SiteBaseUri. A relative path such as "/x"
                    ' becomes an absolute URL on that site, and an already-absolute value is kept
                    ' as given.
                    Dim lvi1 As New ChannelListItem(CType(AppData.SelectedChannelIndex, AppData.Channel), title, item(TextResources.GetText(-352530523)).ToString.Trim, CStr(item(TextResources.GetText(-352530558))), New Uri(FranceTelevisions.SiteBaseUri, item.Value(Of String)(TextResources.GetText(-352530430))).ToString.Trim, New Uri(FranceTelevisions.SiteBaseUri, item.Value(Of String)(TextResources.GetText(-352530447))).ToString.Trim)
                    ' The API gives the duration as whole minutes. For example, 52 becomes
                    ' 00:52:00.
                    lvi1.Duration2 = TimeSpan.FromMinutes(item.Value(Of Integer)(TextResources.GetText(-352573234)))
                    lvi1.Owner2 = item(TextResources.GetText(-352530980)).ToString.Trim
                    lvi1.Created2 = item.Value(Of DateTime)(TextResources.GetText(-352530463))
                    Dim c() As Char = lvi1.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                    c(0) = Char.ToUpper(c(0))
                    lvi1.SubItems.AddRange(New String() {lvi1.Source2, New String(c), lvi1.Genre2})
                    e.ReportProgress(0, lvi1)
                    e.ItemCount += 1
                Next
                Exit Sub
            Case 4
                e.BaseUrl = AppData.ExportFileName
                ' Downloads the JSON for AppData.ScheduledTitles(subIndex). A Nothing result, from
                ' a failed download or parse, ends the branch with nothing listed.
                Dim jo As JObject = CanalPlus.DownloadJson(AppData.ScheduledTitles(CInt(subIndex)))
                If jo Is Nothing Then Exit Sub
                Dim all As New List(Of JArray)
                ' One marker value means the response itself carries a single item array.
                ' Otherwise the document is a set of blocks that are collected one by one into the
                ' list all.
                If CStr(jo.SelectToken(TextResources.GetText(-352530470))) = TextResources.GetText(-352530888) Then
                    Dim tok As JToken = jo.SelectToken(TextResources.GetText(-352530898))
                    all.Add(DirectCast(tok, JArray))
                Else
                    For Each item As JToken In jo.SelectTokens(TextResources.GetText(-352530919))
                        ' A block that carries a link is followed with another download, and its
                        ' array is read from one of two keys in turn. A block without a link gives
                        ' its inline array directly. Blocks that yield no array are skipped.
                        Dim link As JToken = item.SelectToken(TextResources.GetText(-352530851))
                        If link IsNot Nothing Then
                            jo = CanalPlus.DownloadJson(link.Value(Of String)())
                            If jo Is Nothing Then Continue For
                            Dim tok1 As JToken = jo(TextResources.GetText(-352530898))
                            If tok1 IsNot Nothing Then
                                all.Add(DirectCast(tok1, JArray))
                            Else
                                tok1 = jo.SelectToken(TextResources.GetText(-352530754))
                                If tok1 IsNot Nothing Then all.Add(DirectCast(tok1, JArray))
                            End If
                        Else
                            Dim tok2 As JToken = item.SelectToken(TextResources.GetText(-352530898))
                            If tok2 IsNot Nothing Then all.Add(DirectCast(tok2, JArray))
                        End If
                    Next
                End If
                ' x counts only the groups that pass the type filter. Items in the first such
                ' group keep their plain titles, and items in every later group get a resource
                ' suffix appended, so those groups stay apart in the list.
                Dim x As Integer
                For Each group As JArray In all
                    Dim typeToken As JToken = group.SelectToken(TextResources.GetText(-352530803))
                    ' A group is skipped when its type token equals the excluded resource value. A
                    ' group with no type token is still listed.
                    If typeToken Is Nothing OrElse typeToken.Value(Of String)() <> TextResources.GetText(-352530692) Then
                        For Each it As JToken In group
                            If Not e.IsBusy Or e.CancellationPending Then Return
                            Dim title As String = CStr(it(TextResources.GetText(-352572656)))
                            Dim title1 As String = title
                            ' When the second field exists, it either replaces an empty title or
                            ' is joined to the title with a separator. An item without that field
                            ' keeps just its title.
                            If it(TextResources.GetText(-352572805)) IsNot Nothing Then
                                If String.IsNullOrEmpty(title) Then
                                    title1 = CStr(it(TextResources.GetText(-352572805)))
                                Else
                                    title1 = String.Concat(title1, TextResources.GetText(-352529583), it(TextResources.GetText(-352572805)).ToString)
                                End If
                            End If
                            If x > 0 Then title1 &= TextResources.GetText(-352530706)
                            ' The item code is regex group 1 taken from a nested field. When the
                            ' pattern finds no match, code is empty, and both the detail lookup
                            ' and the identifier are built from an empty code.
                            Dim code As String = Regex.Match(it(TextResources.GetText(-352530721))(TextResources.GetText(-352530743)).ToString, TextResources.GetText(-352532165)).Groups(1).Value
                            ' Runs one extra request per item to get the detail JSON that holds
                            ' the broadcast date. A long group therefore costs one request per
                            ' entry.
                            Dim de As JObject = CanalPlus.FetchJsonInfo(code)
                            Dim lvi As New ChannelListItem(AppData.Channel.CanalPlus, title1, CStr(If(it(TextResources.GetText(-352572805)) IsNot Nothing, it(TextResources.GetText(-352572805)), CType(String.Empty, JToken))), code, String.Concat(TextResources.GetText(-352532180), code), CStr(it(TextResources.GetText(-352532128))))
                            Try
                                ' The date is three levels deep in the detail JSON and is parsed
                                ' against an exact resource format. A missing level or a different
                                ' format is swallowed here and Created2 is left unchanged.
                                lvi.Created2 = DateTime.ParseExact(CStr(de(TextResources.GetText(-352532141))(TextResources.GetText(-352532129))(TextResources.GetText(-352532147))), TextResources.GetText(-352529511), Functions.Culture)
                            Catch ex As Exception
                            End Try
                            Dim c() As Char = lvi.Created2.ToString(TextResources.GetText(-352580143), Functions.Culture).ToCharArray()
                            c(0) = Char.ToUpper(c(0))
                            lvi.Visible2 = False
                            ' Unlike the catalog path, the rank here is ItemCount itself, so ranks
                            ' run 0, 1, 2 in arrival order.
                            lvi.Rank2 = e.ItemCount
                            lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                            ' Target2 keeps the title including any later-group suffix, matching
                            ' the text shown in the first column.
                            lvi.Target2 = title1
                            lvi.ToolTipText = lvi.Source2
                            e.ReportProgress(0, lvi)
                            e.ItemCount += 1
                        Next
                        x += 1
                    End If
                Next
                Exit Sub
            Case 6, 9, 22
                e.BaseUrl = AppData.StatusText
                Dim feedUrl As String
                ' Chooses the feed key. Channels 9 and 22 have fixed keys. For channel 6, subIndex
                ' 0 uses a default key. Any other subIndex reads AppData.ColumnFormats(subIndex),
                ' which is used as it stands when it equals one of three reserved values and
                ' otherwise gets a resource prefix.
                Select Case channelId
                    Case 9 : feedUrl = TextResources.GetText(-352532040)
                    Case 22 : feedUrl = TextResources.GetText(-352532053)
                    Case Else
                        If subIndex = 0 Then
                            feedUrl = TextResources.GetText(-352532072)
                        Else
                            feedUrl = AppData.ColumnFormats(CInt(subIndex))
                            If feedUrl <> TextResources.GetText(-352556991) AndAlso feedUrl <> TextResources.GetText(-352556885) AndAlso feedUrl <> TextResources.GetText(-352556897) Then
                                feedUrl = String.Concat(TextResources.GetText(-352557445), AppData.ColumnFormats(CInt(subIndex)))
                            End If
                        End If
                End Select
                ' The feed key goes into the AppData.TitleFormat template, and the response must
                ' be a JSON array of shows.
                Dim listJson As String = Functions.GetSource(String.Format(AppData.TitleFormat, feedUrl), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(listJson) Then Exit Sub
                ' Program ids are remembered across all shows in this request, so a program linked
                ' from several shows is expanded and listed only once.
                Dim ids As New List(Of Integer)
                Dim json As JArray = JArray.Parse(listJson)
                For Each it As JToken In json
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim slug As String = it.Value(Of String)(TextResources.GetText(-352529348))
                    Dim l As String = String.Format(AppData.DateFormat, slug)
                    ' Second level: each show's slug goes into the AppData.DateFormat URL, and
                    ' that URL returns the show's programs as a JSON array.
                    Dim html1 As String = Functions.GetSource(l, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If Not String.IsNullOrEmpty(html1) Then
                        Dim json1 As JArray = JArray.Parse(html1)
                        For Each it1 As JToken In json1
                            ' Exit For leaves only this show's program loop. The outer show loop
                            ' then checks the same cancellation condition and returns.
                            If Not e.IsBusy Or e.CancellationPending Then Exit For
                            Dim identifiebl As String = it1.Value(Of String)(TextResources.GetText(-352532085))
                            Dim id As String = it1.Value(Of String)(TextResources.GetText(-352529348))
                            ' The id field must hold digits, or CInt throws. The integer form is
                            ' what the de-duplication list compares.
                            If Not ids.Contains(CInt(id)) Then
                                ids.Add(CInt(id))
                                Dim lstepi As String = String.Format(AppData.TimeFormat, id)
                                Dim html2 As String = Functions.GetSource(lstepi, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                                If Not String.IsNullOrEmpty(html2) Then
                                    ' Third level: the program JSON is searched for season values.
                                    ' When none are found, a single resource placeholder stands
                                    ' in, so the episode request is still made once without a
                                    ' season part.
                                    Dim sh As List(Of String) = JToken.Parse(html2).SelectTokens(TextResources.GetText(-352531978)).Select(Function(t) t.Value(Of String)()).ToList
                                    If sh.Count = 0 Then sh.Add(TextResources.GetText(-352532032))
                                    For Each season As String In sh
                                        ' Real seasons get a resource prefix before being placed
                                        ' into the AppData.LogFilePath template beside the program
                                        ' id. The placeholder is passed through unchanged.
                                        If season <> TextResources.GetText(-352532032) Then season = String.Concat(TextResources.GetText(-352532023), season)
                                        Dim s As String = String.Format(AppData.LogFilePath, id, season)
                                        Dim html3 As String = Functions.GetSource(s, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                                        If Not String.IsNullOrEmpty(html3) Then
                                            Dim json2 As JArray = JArray.Parse(html3)
                                            ' An empty episode array skips straight to the next
                                            ' season of the same program.
                                            If json2.Count = 0 Then Continue For
                                            For Each it2 As JToken In json2
                                                If Not e.IsBusy Or e.CancellationPending Then Exit For
                                                Dim episodeSlug As String = it2.Value(Of String)(TextResources.GetText(-352532085))
                                                Dim programId As String = it2.SelectToken(TextResources.GetText(-352532420)).Value(Of String)()
                                                Dim dateText As String = it2.SelectToken(TextResources.GetText(-352532462)).Value(Of String)()
                                                ' Episodes with an empty or blank air date are
                                                ' dropped, because the list needs a date to show and
                                                ' sort them.
                                                If Not String.IsNullOrWhiteSpace(dateText) Then
                                                    Dim airDate As Date = DateTime.Parse(dateText, Functions.Culture)
                                                    Dim lvi As New ChannelListItem
                                                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                                                    lvi.Text = String.Format(TextResources.GetText(-352532364), it1.Value(Of String)(TextResources.GetText(-352572656)), it2.Value(Of String)(TextResources.GetText(-352572656)))
                                                    lvi.Source2 = lvi.Text
                                                    lvi.Created2 = airDate
                                                    ' The identifier combines four values in a resource
                                                    ' template: the program's slug, the program id, the
                                                    ' episode slug and a nested program id. A later
                                                    ' download step can then rebuild the episode address
                                                    ' from this one string.
                                                    lvi.Identifier2 = String.Format(TextResources.GetText(-352532380), identifiebl, id, episodeSlug, programId)
                                                    lvi.Duration2 = TimeSpan.FromSeconds(it2.Value(Of Integer)(TextResources.GetText(-352532298)))
                                                    lvi.Genre2 = it2.Value(Of String)(TextResources.GetText(-352529535))
                                                    Dim rating As String = Nothing
                                                    If it2(TextResources.GetText(-352532319)) IsNot Nothing Then
                                                        ' The image URL is built in three steps. The image
                                                        ' path goes into AppData.CacheFilePath, a token is
                                                        ' computed over that string joined with
                                                        ' AppData.LoginUrl, and both are placed into
                                                        ' AppData.ConfigFilePath. Episodes without the image
                                                        ' node keep Url2 as Nothing.
                                                        Dim image_url As String = it2.SelectToken(TextResources.GetText(-352532319)).SelectToken(TextResources.GetText(-352532331)).Value(Of String)()
                                                        Dim hash As String = String.Format(AppData.CacheFilePath, image_url)
                                                        Dim token As String = Functions.GetToken(String.Concat(hash, AppData.LoginUrl))
                                                        rating = String.Format(AppData.ConfigFilePath, hash, token)
                                                    End If
                                                    lvi.Url2 = rating
                                                    Dim dateLabel As String = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture)
                                                    ' Normalises case rather than only capitalising. The
                                                    ' first letter is upper-cased and the rest
                                                    ' lower-cased with invariant rules, so "tUESDAY 4"
                                                    ' becomes "Tuesday 4".
                                                    dateLabel = String.Concat(dateLabel.Substring(0, 1).ToUpperInvariant, dateLabel.Substring(1).ToLowerInvariant)
                                                    lvi.SubItems.AddRange(New String() {lvi.Text, dateLabel, lvi.Genre2})
                                                    lvi.ToolTipText = lvi.Genre2
                                                    lvi.Text = lvi.SubItems(1).Text
                                                    e.ReportProgress(0, lvi)
                                                    e.ItemCount += 1
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
                Exit Sub
            Case 7
                e.BaseUrl = AppData.CurrentProgramTitle
                Dim feedUrl As String
                ' subIndex 0 builds the first-page URL from a template holding a base name and a
                ' time-zone value. Other values take the URL stored as Item2 of
                ' AppData.PendingHeaderPairs(subIndex).
                If subIndex = 0 Then
                    Dim baseName As String = TextResources.GetText(-352532344)
                    Dim timeZone As String = TextResources.GetText(-352532233)
                    feedUrl = String.Format(TextResources.GetText(-352532249), baseName, timeZone)
                Else
                    feedUrl = AppData.PendingHeaderPairs(CInt(subIndex)).Item2
                End If
                ' Pages through the feed. Each response carries the URL of the next page, and the
                ' loop ends when a download returns Nothing or when no next-page token is present.
                Do
                    Dim json As JToken = Arte.DownloadJson(feedUrl, e.UseProxy)
                    If json Is Nothing Then Exit Sub
                    Dim col As JToken = json.SelectToken(TextResources.GetText(-352531581))
                    For Each it As JToken In col
                        ' Exit For ends only the loop over this page's items. The code after it
                        ' still reads the next-page token before the outer loop continues.
                        If Not e.IsBusy Or e.CancellationPending Then Exit For
                        Dim title As String = it.Value(Of String)(TextResources.GetText(-352572656))
                        Dim desc As String = it.Value(Of String)(TextResources.GetText(-352572805))
                        ' A non-empty second field is added to the title through a resource
                        ' format, and the combined text is both Source2 and the visible Text.
                        If Not String.IsNullOrEmpty(desc) Then title &= String.Format(TextResources.GetText(-352531572), desc)
                        Dim rating As String = it.Value(Of String)(TextResources.GetText(-352531463))
                        Dim channel As String = it.Value(Of String)(TextResources.GetText(-352531474))
                        ' Genre falls back to the owning channel name when the primary field is
                        ' blank, and to an empty string when both are blank, so the genre column
                        ' never holds Nothing.
                        If String.IsNullOrWhiteSpace(rating) Then
                            rating = channel
                            If String.IsNullOrWhiteSpace(rating) Then rating = String.Empty
                        End If
                        Dim url As String = it.Value(Of String)(TextResources.GetText(-352530430))
                        Dim [date] As JToken = it.SelectToken(TextResources.GetText(-352531520))
                        Dim airDate As DateTime
                        ' The preferred date field is used when its token is typed as a JSON date.
                        ' Otherwise the alternative field is read instead, and [date] now refers
                        ' to that alternative token.
                        If [date].Type = JTokenType.Date Then
                            airDate = [date].Value(Of DateTime)()
                        Else
                            [date] = it.SelectToken(TextResources.GetText(-352531915))
                            airDate = [date].Value(Of DateTime)()
                        End If
                        Dim cd As String = it.Value(Of String)(TextResources.GetText(-352531924))
                        Dim img As String = it.SelectToken(TextResources.GetText(-352531962)).Value(Of String)()
                        Dim rcm As Boolean = it.Value(Of Boolean)(TextResources.GetText(-352531846))
                        Dim chpth As String = it.SelectToken(TextResources.GetText(-352531866)).Value(Of String)()
                        Dim lvi As New ChannelListItem
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = title
                        lvi.Text = lvi.Source2
                        lvi.Genre2 = rating
                        lvi.Owner2 = channel
                        lvi.Identifier2 = url
                        lvi.Created2 = airDate
                        lvi.Duration2 = TimeSpan.FromSeconds(CDbl(cd))
                        lvi.Url2 = img
                        lvi.Label2 = chpth
                        lvi.Pinned2 = rcm
                        ' This tests the token actually used, which may be the alternative one.
                        ' The date column is filled only when that token is a JSON date, and it is
                        ' left blank otherwise.
                        If [date].Type = JTokenType.Date Then
                            Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                            c(0) = Char.ToUpper(c(0))
                            lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                        Else
                            lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, lvi.Genre2})
                        End If
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Next
                    ' The next-page URL comes from the response itself. Its absence is the normal
                    ' end of the listing.
                    Dim nextEpisode As JToken = json.SelectToken(TextResources.GetText(-352531904))
                    If nextEpisode Is Nothing Then Exit Sub
                    feedUrl = CStr(nextEpisode)
                Loop
            Case 8, 17
                ' firstSub walks the id table. With subIndex 0 each pass fetches entry firstSub +
                ' 1, so a table of 4 entries is read at indexes 1, 2 and 3 and the loop stops when
                ' firstSub reaches 3. With subIndex above 0, only that entry is fetched, and the
                ' Exit Sub after the first pass ends the branch.
                Dim firstSub As Integer = CInt(subIndex)
                Dim n As New List(Of Integer)
                Do
                    If channelId = 8 Then
                        html = Functions.GetSource(String.Concat(TextResources.GetText(-352531802), AppData.ProgramIdList(If(subIndex = 0, firstSub + 1, firstSub))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                    Else
                        html = Functions.GetSource(String.Concat(TextResources.GetText(-352531743), AppData.CookieValues(If(subIndex = 0, firstSub + 1, firstSub))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                    End If
                    If Not String.IsNullOrEmpty(html) Then
                        Dim doc As New XmlDocument
                        ' Clearing XmlResolver stops LoadXml from fetching external DTDs or
                        ' entities named in the downloaded feed.
                        doc.XmlResolver = Nothing
                        doc.LoadXml(html)
                        For Each node As XmlNode In doc.SelectNodes(TextResources.GetText(-352533215))
                            If Not e.IsBusy Or e.CancellationPending Then Return
                            ' Nodes whose marker attribute equals the excluded resource value are
                            ' skipped. Nodes with no such attribute are listed.
                            If node.SelectSingleNode(TextResources.GetText(-352533231)) Is Nothing OrElse node.SelectSingleNode(TextResources.GetText(-352533231)).Value <> TextResources.GetText(-352533239) Then
                                Dim id As Integer = CInt(node.SelectSingleNode(TextResources.GetText(-352533132)).Value)
                                Dim title As String = node.SelectSingleNode(TextResources.GetText(-352533152)).FirstChild.Value.Trim
                                Dim subtitle As String = node.SelectSingleNode(TextResources.GetText(-352533140)).FirstChild.Value.Trim
                                ' The subtitle is appended only when it is not already part of the
                                ' title, after any copy of the title inside it is removed. For
                                ' example, title "A" with subtitle "A B" gives "A", the separator,
                                ' then "B".
                                If Not String.IsNullOrEmpty(subtitle) AndAlso Not title.Contains(subtitle) Then
                                    title = String.Concat(title, TextResources.GetText(-352529583), subtitle.Replace(title, Nothing).Trim)
                                End If
                                Dim dateAndTime As String
                                ' The date and time come from one pair of nodes. If either is
                                ' missing, FirstChild on Nothing throws and a second pair of nodes
                                ' is tried. If both pairs are missing, the exception leaves the
                                ' method.
                                Try
                                    dateAndTime = String.Concat(node.SelectSingleNode(TextResources.GetText(-352533155)).FirstChild.Value.Trim, TextResources.GetText(-352572549), node.SelectSingleNode(TextResources.GetText(-352533066)).FirstChild.Value.Trim)
                                Catch ex As Exception
                                    dateAndTime = String.Concat(node.SelectSingleNode(TextResources.GetText(-352533080)).FirstChild.Value.Trim, TextResources.GetText(-352572549), node.SelectSingleNode(TextResources.GetText(-352533120)).FirstChild.Value.Trim)
                                End Try
                                Dim content As String = Regex.Replace(node.SelectSingleNode(TextResources.GetText(-352532999)).FirstChild.Value.Trim, TextResources.GetText(-352533009), String.Empty)
                                Dim url As String = String.Concat(TextResources.GetText(-352532180), CStr(id))
                                Dim ul As String = node.SelectSingleNode(TextResources.GetText(-352533031)).FirstChild.Value.Trim
                                Dim lvi As New ChannelListItem With {.Text = title}
                                lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                                lvi.Source2 = title
                                lvi.Genre2 = content
                                lvi.Title2 = CStr(id)
                                lvi.Identifier2 = url
                                lvi.Url2 = node.SelectSingleNode(TextResources.GetText(-352533448)).FirstChild.Value.Trim
                                lvi.Notes2 = ul
                                Try
                                    lvi.Created2 = DateTime.Parse(dateAndTime, Functions.Culture)
                                Catch ex As Exception
                                End Try
                                Dim c() As Char
                                ' A date text containing the resource marker hides the item and is
                                ' formatted with AppConfig.GetDefaultTitle(). Other dates use
                                ' AppConfig.GetProfilePath().
                                If dateAndTime.Contains(TextResources.GetText(-352533474)) Then
                                    lvi.Visible2 = False
                                    c = lvi.Created2.ToString(AppConfig.GetDefaultTitle(), Functions.Culture).ToCharArray()
                                    c(0) = Char.ToUpper(c(0))
                                Else
                                    c = lvi.Created2.ToString(AppConfig.GetProfilePath(), Functions.Culture).ToCharArray()
                                End If
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {title, New String(c), content})
                                lvi.ToolTipText = content
                                e.ReportProgress(0, lvi)
                                e.ItemCount += 1
                            End If
                        Next
                    End If
                    firstSub += 1
                    If subIndex > 0 Then Exit Sub
                Loop Until firstSub = If(channelId = 8, AppData.ProgramIdList.Count, AppData.CookieValues.Count) - 1
                Return
            Case 12, 25
                ' The listing URL is Item2 of AppData.StreamPairs(subIndex). The same URL later
                ' serves as the base for resolving relative show links.
                html = Functions.GetSource(AppData.StreamPairs(CInt(subIndex)).Item2, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub
                Dim doc As New HtmlAgilityPack.HtmlDocument
                doc.LoadHtml(html)
                ' imageUrl is declared outside the loop and is only reassigned when a sibling
                ' counter node reads 1. A show that fails that test keeps the image found for an
                ' earlier show. Errors in this lookup are swallowed.
                Dim imageUrl As String
                Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes(TextResources.GetText(-352533495))
                If nodes Is Nothing Then Exit Sub
                For Each node As HtmlNode In nodes
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Try
                        If Integer.Parse(node.ParentNode.SelectSingleNode(TextResources.GetText(-352533416)).FirstChild.InnerText) = 1 Then
                            imageUrl = node.SelectSingleNode(TextResources.GetText(-352533332)).SelectSingleNode(TextResources.GetText(-352533303)).GetAttributeValue(TextResources.GetText(-352529592), String.Empty)
                        End If
                    Catch ex As Exception
                    End Try
                    Dim pageUrl As String = node.GetAttributeValue(TextResources.GetText(-352527887), String.Empty)
                    pageUrl = New Uri(New Uri(AppData.StreamPairs(CInt(subIndex)).Item2), pageUrl).ToString
                    ' One extra request per show fetches its own page. The show title, optional
                    ' date and episode list all come from this page.
                    Dim page As String = Functions.GetSource(pageUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    Dim pageDoc As New HtmlAgilityPack.HtmlDocument
                    pageDoc.LoadHtml(page)
                    Dim title As String = pageDoc.DocumentNode.SelectSingleNode(TextResources.GetText(-352532729)).InnerText.Trim
                    title = WebUtility.HtmlDecode(title)
                    Dim episodes As HtmlNodeCollection = pageDoc.DocumentNode.SelectNodes(TextResources.GetText(-352532629))
                    Dim lvi As New ChannelListItem
                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                    lvi.Source2 = title
                    lvi.Text = lvi.Source2
                    lvi.Url2 = imageUrl
                    lvi.Visible2 = False
                    lvi.Identifier2 = pageUrl
                    Dim dateNode As HtmlNode = pageDoc.DocumentNode.SelectSingleNode(TextResources.GetText(-352532589))
                    If dateNode IsNot Nothing Then
                        Dim m As Match = Regex.Match(dateNode.InnerText.Trim, TextResources.GetText(-352532507))
                        Dim airDate As DateTime = DateTime.Parse(m.Groups(1).Value, Functions.Culture)
                        TimeSpan.Parse(m.Groups(2).Value, Functions.Culture)
                        lvi.Created2 = airDate
                        Dim c() As Char = lvi.Created2.ToString(AppConfig.GetDefaultTitle(), Functions.Culture).ToCharArray()
                        c(0) = Char.ToUpper(c(0))
                        lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Owner2})
                    Else
                        lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, lvi.Owner2})
                    End If
                    ' A show page without an episode list is reported as a single item. When
                    ' episodes exist, only the episodes are reported, each with its own URL and
                    ' image, and the show-level item built above is replaced.
                    If episodes Is Nothing Then
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Else
                        For Each episode As HtmlNode In episodes
                            Dim episodeTitle As String = episode.SelectSingleNode(TextResources.GetText(-352532940)).InnerText.Trim
                            Dim fullTitle As String = String.Format(TextResources.GetText(-352532364), title, episodeTitle)
                            fullTitle = WebUtility.HtmlDecode(fullTitle)
                            Dim episodeUrl As String = episode.SelectSingleNode(TextResources.GetText(-352583616)).GetAttributeValue(TextResources.GetText(-352527887), String.Empty)
                            episodeUrl = New Uri(New Uri(pageUrl), episodeUrl).ToString
                            imageUrl = episode.SelectSingleNode(TextResources.GetText(-352532960)).GetAttributeValue(TextResources.GetText(-352529592), String.Empty)
                            Dim episodeDate As HtmlNode = episode.SelectSingleNode(TextResources.GetText(-352532981))
                            lvi = New ChannelListItem
                            lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                            lvi.Source2 = fullTitle
                            lvi.Text = lvi.Source2
                            lvi.Url2 = imageUrl
                            lvi.Visible2 = False
                            lvi.Identifier2 = episodeUrl
                            If episodeDate IsNot Nothing Then
                                ' The first three characters of the date text are dropped before
                                ' exact parsing against a resource format, so the text must be at
                                ' least three characters longer than the date.
                                Dim airDate As DateTime = DateTime.ParseExact(episodeDate.InnerText.Trim.Substring(3), TextResources.GetText(-352532875), Functions.Culture)
                                lvi.Created2 = airDate
                                Dim c() As Char = lvi.Created2.ToString(AppConfig.GetDefaultTitle(), Functions.Culture).ToCharArray()
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Owner2})
                            Else
                                lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, lvi.Owner2})
                            End If
                            e.ReportProgress(0, lvi)
                            e.ItemCount += 1
                        Next
                    End If
                Next
                Exit Sub
            Case 13
                e.BaseUrl = AppData.RefreshToken
                ' Requests page numbers 0 through 10, at most eleven pages. The proxy flag is
                ' forced to False here, whatever e.UseProxy says.
                Dim page As Integer = 0
                Do
                    ' Item2 of AppData.CredentialPairs(subIndex) and the page number are filled
                    ' into a resource URL template. A page whose query finds no nodes ends the
                    ' branch early.
                    Dim listHtml As String = Functions.GetSource(String.Format(TextResources.GetText(-352532886), AppData.CredentialPairs(CInt(subIndex)).Item2, page), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    Dim doc As New HtmlAgilityPack.HtmlDocument
                    doc.LoadHtml(listHtml)
                    Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes(TextResources.GetText(-352532903))
                    If nodes Is Nothing Then Exit Sub
                    For Each node As HtmlNode In nodes
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        Dim title As String = node.SelectSingleNode(TextResources.GetText(-352532826)).InnerText
                        title = WebUtility.HtmlDecode(title)
                        Dim subtitle As String = node.SelectSingleNode(TextResources.GetText(-352528264)).GetAttributeValue(TextResources.GetText(-352528313), String.Empty)
                        subtitle = WebUtility.HtmlDecode(subtitle)
                        ' The decoded subtitle attribute is always joined after a separator, even
                        ' when it is empty.
                        title = String.Concat(title, TextResources.GetText(-352529583), subtitle)
                        Dim image As String = node.SelectSingleNode(TextResources.GetText(-352532838)).GetAttributeValue(TextResources.GetText(-352529592), String.Empty)
                        Dim link As String = node.GetAttributeValue(TextResources.GetText(-352528225), String.Empty)
                        ' Relative item links are resolved against e.BaseUrl, so
                        ' AppData.RefreshToken must hold an absolute URI or the Uri constructor
                        ' throws.
                        link = New Uri(New Uri(e.BaseUrl), link).ToString
                        Dim itemId As String = node.GetAttributeValue(TextResources.GetText(-352532761), String.Empty)
                        ' The duration node holds whole minutes as plain digits. Integer.Parse
                        ' throws on anything else, which ends the branch.
                        Dim duration As TimeSpan = TimeSpan.FromMinutes(Integer.Parse(node.SelectSingleNode(TextResources.GetText(-352532770)).InnerText))
                        Dim airDate As DateTime = DateTime.Parse(node.SelectSingleNode(TextResources.GetText(-352534226)).InnerText, Functions.Culture)
                        Dim lvi As New ChannelListItem
                        lvi.Comment2 = e.BaseUrl
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = title
                        lvi.Text = lvi.Source2
                        lvi.Title2 = itemId
                        lvi.Url2 = image
                        lvi.Identifier2 = link
                        lvi.Created2 = airDate
                        lvi.Visible2 = False
                        lvi.Duration2 = duration
                        Dim c() As Char = lvi.Created2.ToString(AppConfig.GetDefaultTitle(), Functions.Culture).ToCharArray()
                        c(0) = Char.ToUpper(c(0))
                        lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), String.Empty})
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Next
                    page += 1
                Loop While page <= 10
                Return
            Case 37
                e.BaseUrl = AppData.AuthScheme
                ' Page numbers start at 1 and have no upper bound. The loop ends only on an empty
                ' response, a page whose query finds no nodes, or cancellation.
                Dim pageNumber As UInteger = 1
                Do
                    ' subIndex 0 appends the page number to the listing URL. Other values call a
                    ' fixed endpoint and pass, as GetSource's third argument, a string built from
                    ' AppData.QueuedIds(subIndex) and the page number.
                    If subIndex = 0 Then
                        html = Functions.GetSource(String.Concat(e.BaseUrl, TextResources.GetText(-352534150), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 60000, False, e.UseProxy, Nothing, Nothing)
                    Else
                        html = Functions.GetSource(String.Concat(e.BaseUrl, TextResources.GetText(-352534090)), Nothing, String.Concat(TextResources.GetText(-352534129), AppData.QueuedIds(CInt(subIndex)), TextResources.GetText(-352534047), CStr(pageNumber)), Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 60000, False, e.UseProxy, Nothing, Nothing)
                    End If
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    Dim doc As New HtmlAgilityPack.HtmlDocument
                    doc.LoadHtml(html)
                    Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes(TextResources.GetText(-352534062))
                    If nodes Is Nothing Then Exit Sub
                    For Each node As HtmlNode In nodes
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        Dim lvi As New ChannelListItem
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = node.SelectSingleNode(TextResources.GetText(-352534475)).InnerText.Trim
                        lvi.Text = lvi.Source2
                        lvi.Visible2 = False
                        lvi.Comment2 = e.BaseUrl
                        lvi.Url2 = New Uri(New Uri(e.BaseUrl), node.SelectSingleNode(TextResources.GetText(-352529569)).Attributes(TextResources.GetText(-352529592)).Value).ToString
                        lvi.Identifier2 = New Uri(New Uri(e.BaseUrl), node.SelectSingleNode(TextResources.GetText(-352583616)).Attributes(TextResources.GetText(-352527887)).Value).ToString
                        ' Notes2 keeps the whole first regex match (group 0) found in a link
                        ' attribute, or an empty string when nothing matches.
                        lvi.Notes2 = Regex.Match(node.SelectSingleNode(TextResources.GetText(-352583616)).Attributes(TextResources.GetText(-352534492)).Value, TextResources.GetText(-352534506)).Groups(0).Value
                        Try
                            ' The date is the full regex match inside a node's text. If the node
                            ' or the parse fails, Created2 is left as it was and the date column
                            ' shows that value.
                            lvi.Created2 = DateTime.Parse(Regex.Match(node.SelectSingleNode(TextResources.GetText(-352534406)).InnerText, TextResources.GetText(-352534459)).Groups(0).Value, Functions.Culture)
                        Catch ex As Exception
                        End Try
                        Dim c() As Char = lvi.Created2.ToString(TextResources.GetText(-352580143), Functions.Culture).ToCharArray()
                        c(0) = Char.ToUpper(c(0))
                        lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), String.Empty})
                        lvi.Text = lvi.SubItems(1).Text
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Next
                    pageNumber += 1UI
                Loop
            Case 15, 34
                ' Chooses between the two feeds by AppData.SelectedChannelIndex rather than
                ' channelId. An empty id table for the chosen feed means no request is made.
                If AppData.SelectedChannelIndex = 15 Then
                    If AppData.RetryIds.Count = 0 Then Exit Sub
                    ' The selected id is escaped with Uri.EscapeDataString before being placed
                    ' after the key and the resource separator, so spaces and reserved characters
                    ' do not break the query.
                    html = Functions.GetSource(String.Concat(TextResources.GetText(-352527395), AppData.LastError, TextResources.GetText(-352534366), Uri.EscapeDataString(AppData.RetryIds(CInt(subIndex)))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Return
                Else
                    If AppData.SkippedIds.Count = 0 Then Exit Sub
                    html = Functions.GetSource(String.Concat(TextResources.GetText(-352527786), AppData.PendingCacheKey, TextResources.GetText(-352534366), Uri.EscapeDataString(AppData.SkippedIds(CInt(subIndex)))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                End If
                Dim jo As JObject = DirectCast(JsonConvert.DeserializeObject(html), JObject)
                For Each it As JObject In jo(TextResources.GetText(-352531581))
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim lvi As New ChannelListItem
                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                    lvi.Source2 = CStr(it(TextResources.GetText(-352572656)))
                    lvi.Text = lvi.Source2
                    ' The timestamp counts seconds from 1970-01-01. The DateTime built here has
                    ' unspecified Kind, which ToLocalTime treats as UTC, so 86400 becomes midnight
                    ' UTC on 2 January 1970 shifted to local time.
                    lvi.Created2 = New DateTime(1970, 1, 1, 0, 0, 0).AddSeconds(CDbl(it(TextResources.GetText(-352534389)))).ToLocalTime
                    lvi.Identifier2 = CStr(it(TextResources.GetText(-352534280)))
                    lvi.Title2 = CStr(it(TextResources.GetText(-352534293)))
                    lvi.Genre2 = CStr(it(TextResources.GetText(-352529535)))
                    lvi.Url2 = CStr(it(TextResources.GetText(-352530992)))
                    ' This API reports duration in milliseconds. For example, 90000 becomes
                    ' 00:01:30.
                    lvi.Duration2 = TimeSpan.FromMilliseconds(CDbl(it(TextResources.GetText(-352534316))))
                    Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                    c(0) = Char.ToUpper(c(0))
                    lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                    e.ReportProgress(0, lvi)
                    e.ItemCount += 1
                Next
                Exit Sub
            Case 16
                e.BaseUrl = AppData.ContentType
                ' subIndex 0 to 2 pick which index entries to read. 0 gives i from 1 to 2, 1 gives
                ' only 1 and 2 gives only 2. Values of 3 or more skip this block and page through
                ' a search instead.
                If subIndex < 3 Then
                    Dim min As Integer = If(subIndex < 2, 1, 2)
                    Dim max As Integer = If(subIndex = 1, 1, 2)
                    For i As Integer = min To max
                        html = Functions.GetSource(AppData.UserAgentHeaders(i), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        If String.IsNullOrEmpty(html) Then Exit Sub
                        Dim json As JObject = DirectCast(JsonConvert.DeserializeObject(html), JObject)
                        For Each it2 As JToken In json(TextResources.GetText(-352534324))
                            ' Each item's detail URL is the index URL with two resource substrings
                            ' replaced, followed by the item's id. This request ignores
                            ' e.UseProxy.
                            html = Functions.GetSource(String.Concat(AppData.UserAgentHeaders(i).Replace(TextResources.GetText(-352530570), TextResources.GetText(-352533697)).Replace(TextResources.GetText(-352533743), TextResources.GetText(-352533730)), it2(TextResources.GetText(-352529348)).ToString), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                            If Not String.IsNullOrEmpty(html) Then
                                Dim json2 As JObject = DirectCast(JsonConvert.DeserializeObject(html), JObject)
                                For Each it3 As JToken In json2(TextResources.GetText(-352531581))
                                    If Not e.IsBusy Or e.CancellationPending Then Return
                                    ' Titles combine the parent entry's title and the child's
                                    ' title with a separator, both trimmed, so every child carries
                                    ' its collection name.
                                    Dim title As String = String.Concat(it2(TextResources.GetText(-352572656)).ToString.Trim, TextResources.GetText(-352529583), it3(TextResources.GetText(-352572656)).ToString.Trim)
                                    Dim lvi As New ChannelListItem
                                    lvi.Comment2 = e.BaseUrl
                                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                                    lvi.Source2 = title
                                    lvi.Text = lvi.Source2
                                    lvi.Url2 = CStr(it3(TextResources.GetText(-352533750)))
                                    lvi.Identifier2 = CStr(it3(TextResources.GetText(-352533637)))
                                    lvi.Created2 = it3.Value(Of DateTime)(TextResources.GetText(-352529454))
                                    lvi.Genre2 = it3(TextResources.GetText(-352529535)).ToString.Trim
                                    Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                                    c(0) = Char.ToUpper(c(0))
                                    lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                                    e.ReportProgress(0, lvi)
                                    e.ItemCount += 1
                                Next
                            End If
                        Next
                    Next
                    Return
                End If
                ' Resets the worker's completed counter before paging the search results.
                e.CompletedCount = 0
                Dim pageNumber As UInteger = 1
                Dim matches As MatchCollection
                Do
                    ' Each page request sends one extra header taken from resources and appends
                    ' the page number to e.BaseUrl plus the AppData.UserAgentHeaders(subIndex)
                    ' path.
                    html = Functions.GetSource(String.Concat(e.BaseUrl, AppData.UserAgentHeaders(CInt(subIndex)), TextResources.GetText(-352533654), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, New Dictionary(Of String, String) From {{TextResources.GetText(-352533674), TextResources.GetText(-352533687)}}, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    ' ExplicitCapture keeps only the named groups, and Singleline lets the pattern
                    ' span line breaks in the markup. The named groups supply title, image and
                    ' link.
                    matches = Regex.Matches(html, TextResources.GetText(-352533598), RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    For Each carmatch As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        Dim lvi As New ChannelListItem
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = carmatch.Groups(TextResources.GetText(-352572656)).Value
                        lvi.Text = lvi.Source2
                        lvi.Url2 = carmatch.Groups(TextResources.GetText(-352529440)).Value.Replace(TextResources.GetText(-352533538), TextResources.GetText(-352533554))
                        lvi.Comment2 = e.BaseUrl
                        lvi.Identifier2 = String.Concat(e.BaseUrl, carmatch.Groups(TextResources.GetText(-352530430)).Value)
                        ' Ranks here start at 1. ItemCount is 0 for the first match, so that match
                        ' gets rank 1.
                        lvi.Rank2 = CUInt(e.ItemCount + 1)
                        lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, String.Empty})
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Next
                    pageNumber += 1UI
                Loop While matches.Count > 0
                Return
            Case 18
                e.BaseUrl = AppData.OriginUrl
                Dim listUrl As String = String.Format(TextResources.GetText(-352533957), StreamApi.GetDefaultQuery())
                html = Functions.GetSource(listUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub
                Dim json As JToken = JToken.Parse(html)
                Dim col As JArray = json.Value(Of JArray)(TextResources.GetText(-352534011))
                ' The first request acts as a probe. When the expected array is missing or empty,
                ' StreamApi.Authenticate runs, and the list is fetched again below with a fresh
                ' default query.
                If json.SelectToken(TextResources.GetText(-352534011)) Is Nothing OrElse Not json.SelectToken(TextResources.GetText(-352534011)).HasValues Then StreamApi.Authenticate()
                If subIndex = 0 Then
                    listUrl = String.Format(TextResources.GetText(-352533957), StreamApi.GetDefaultQuery())
                    html = Functions.GetSource(listUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    json = JToken.Parse(html)
                    col = json.Value(Of JArray)(TextResources.GetText(-352534011))
                    If col Is Nothing Then Exit Sub
                    ' A present but empty array returns with nothing listed, while a missing array
                    ' has already ended the branch.
                    If Not col.HasValues Then Return
                Else
                    listUrl = String.Format(TextResources.GetText(-352533957), StreamApi.GetCategoriesQuery())
                    html = Functions.GetSource(listUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    json = JToken.Parse(html)
                    Try
                        ' Some responses are a JSON string that wraps the real document. Reading
                        ' the array then throws, so the string value is parsed a second time and
                        ' the array is read from that.
                        col = json.Value(Of JArray)(TextResources.GetText(-352534011))
                    Catch ex As Exception
                        json = JToken.Parse(json.Value(Of String)())
                        col = json.Value(Of JArray)(TextResources.GetText(-352534011))
                    End Try
                    If col Is Nothing OrElse Not col.HasValues Then Exit Sub
                    ' Keeps only entries whose type field equals a resource value and takes their
                    ' id field. Each id becomes a separate program query below.
                    Dim programIds As IEnumerable(Of String) = col.Where(Function(y) y.Value(Of String)(TextResources.GetText(-352583490)) = TextResources.GetText(-352583508)).Select(Function(y) y.Value(Of String)(TextResources.GetText(-352583521)))
                    Dim c As New JArray()
                    For Each it As String In programIds
                        listUrl = String.Format(TextResources.GetText(-352533957), StreamApi.GetProgramQuery(it))
                        html = Functions.GetSource(listUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                        If Not String.IsNullOrEmpty(html) Then
                            json = JToken.Parse(html)
                            Try
                                col = json.Value(Of JArray)(TextResources.GetText(-352534011))
                            Catch ex As Exception
                                json = JToken.Parse(json.Value(Of String)())
                                col = json.Value(Of JArray)(TextResources.GetText(-352534011))
                            End Try
                            ' JArray.Add with an enumerable adds each child separately, so c ends
                            ' up as one flat array holding every program's entries.
                            If col IsNot Nothing AndAlso col.HasValues Then c.Add(col.Children)
                        End If
                    Next
                    If c.Count = 0 Then Exit Sub
                    col = c
                End If
                For Each it As JToken In col
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim title As String = it.Value(Of String)(TextResources.GetText(-352533901)).Trim
                    Dim subtitle As String = it.Value(Of String)(TextResources.GetText(-352533918)).Trim
                    subtitle = WebUtility.HtmlDecode(subtitle)
                    Dim description As String = it.Value(Of String)(TextResources.GetText(-352533930)).Trim
                    description = WebUtility.HtmlDecode(description)
                    Dim image As String = it.Value(Of String)(TextResources.GetText(-352533942)).Trim
                    Dim season As Integer = it.Value(Of Integer)(TextResources.GetText(-352533826))
                    Dim episode As Integer = it.Value(Of Integer)(TextResources.GetText(-352533869))
                    ' Episode and season numbers are appended to the subtitle through a resource
                    ' format. Missing numbers read as 0 from Value(Of Integer).
                    subtitle &= String.Format(TextResources.GetText(-352533881), episode, season)
                    Dim rating As String = it.Value(Of String)(TextResources.GetText(-352533767)).Trim
                    Dim category As String = it.Value(Of String)(TextResources.GetText(-352533781)).Trim
                    Dim [date] As Date = it.Value(Of Date)(TextResources.GetText(-352533800))
                    Dim url As String = it.Value(Of String)(TextResources.GetText(-352533815)).Trim
                    Dim lvi As New ChannelListItem
                    lvi.Comment2 = e.BaseUrl
                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                    ' The visible text joins subtitle and description, and the series title itself
                    ' is kept in Title2 rather than shown.
                    lvi.Source2 = String.Concat(subtitle, TextResources.GetText(-352529583), description)
                    lvi.Text = lvi.Source2
                    lvi.Url2 = image
                    lvi.Genre2 = category
                    lvi.Rank2 = CUInt(e.ItemCount + 1)
                    lvi.Notes2 = url
                    lvi.Created2 = [date]
                    lvi.Title2 = title
                    Dim ch() As Char = lvi.Created2.ToString(AppConfig.GetDefaultTitle(), Functions.Culture).ToCharArray()
                    ch(0) = Char.ToUpper(ch(0))
                    lvi.SubItems.AddRange(New String() {lvi.Source2, New String(ch), lvi.Genre2})
                    e.ReportProgress(0, lvi)
                    e.ItemCount += 1
                Next
                Exit Sub
            Case 21
                e.BaseUrl = AppData.RegionCode
                Dim pageCount As Integer = 1
                Dim page As Integer
                Dim dayOffset As Integer
                Do
                    ' page starts at 0 and is raised before each request, so the first request is
                    ' for page 1.
                    page += 1
                    ' The page number is written by replacing every "1" in the
                    ' AppData.RegionList(subIndex) URL with the current number. The URL must
                    ' therefore contain the digit 1 only where the page number goes. Page 1 leaves
                    ' the URL unchanged.
                    html = Functions.GetSource(AppData.RegionList(CInt(subIndex)).Replace(CStr(1), CStr(page)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    Dim jo As JObject = JObject.Parse(html)
                    ' The total page count is read from the first response. The loop ends after
                    ' the page whose number equals it, so a count of 3 fetches pages 1, 2 and 3.
                    If pageCount = 1 Then pageCount = CInt(jo(TextResources.GetText(-352535240)))
                    For Each it As JToken In jo(TextResources.GetText(-352531581))
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        Dim lvi As New ChannelListItem
                        lvi.Comment2 = e.BaseUrl
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = CStr(it(TextResources.GetText(-352573246)))
                        lvi.Text = lvi.Source2
                        ' Drops the first eight characters of the identifier field before storing
                        ' it in Title2.
                        lvi.Title2 = it(TextResources.GetText(-352535251)).ToString.Substring(8)
                        lvi.Url2 = CStr(it(TextResources.GetText(-352535265)))
                        If Not String.IsNullOrEmpty(CStr(it(TextResources.GetText(-352573234)))) Then
                            lvi.Duration2 = TimeSpan.FromSeconds(it.Value(Of Integer)(TextResources.GetText(-352573234)))
                        End If
                        ' Replacing "h" with ":" turns an air time such as "20h30" into "20:30",
                        ' the form both date paths below expect.
                        Dim airText As String = it(TextResources.GetText(-352529454)).ToString.Replace("h"c, ":"c)
                        Try
                            ' Short texts (14 characters or fewer) are a day name and a time.
                            ' Longer ones carry a full date after two resource replacements and
                            ' are parsed directly.
                            If airText.Length <= 14 Then
                                Dim dayName As String = airText.Split(" "c)(0).ToLower
                                Dim hour As String = airText.Split(" "c)(1)
                                Dim day As DateTime
                                ' Walks back from today until the formatted day name matches.
                                ' dayOffset is decremented after each candidate and persists
                                ' across items and pages, so each later search begins one day
                                ' before the previous match and dates never move forward through
                                ' the list.
                                Do
                                    day = Now.Date.AddDays(dayOffset)
                                    dayOffset -= 1
                                Loop While day.ToString(TextResources.GetText(-352535179), Functions.Culture) <> dayName
                                ' The hour and minute are taken at fixed positions. For "20:30",
                                ' characters 0 to 1 give 20 hours and characters 3 to 4 give 30
                                ' minutes, added to the matched day.
                                lvi.Created2 = day.AddHours(CDbl(hour.Substring(0, 2))).AddMinutes(CDbl(hour.Substring(3, 2)))
                            Else
                                airText = airText.Replace(TextResources.GetText(-352535200), TextResources.GetText(-352529874)).Replace(TextResources.GetText(-352535185), TextResources.GetText(-352535206))
                                lvi.Created2 = DateTime.Parse(airText, Functions.Culture)
                            End If
                            Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                            c(0) = Char.ToUpper(c(0))
                            lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), String.Empty})
                        Catch ex As Exception
                            lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, String.Empty})
                        End Try
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Next
                Loop Until page = pageCount
                Return
            Case 23
                e.BaseUrl = AppData.TimeZoneId
                Dim pageNumber As Integer = 1
                Dim l As New List(Of String)
                Do
                    html = Functions.GetSource(String.Concat(e.BaseUrl, TextResources.GetText(-352535231), CStr(pageNumber)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    ' A response without the resource marker text is treated as the end of the
                    ' results. This is the only way the unbounded page loop ends, apart from an
                    ' empty response or cancellation.
                    If String.IsNullOrEmpty(html) OrElse Not html.Contains(TextResources.GetText(-352535109)) Then Exit Sub
                    ' The pattern itself is read from AppData.LocaleName. Its named groups supply
                    ' the link, title, image, genre and duration used below.
                    Dim mcol As MatchCollection = Regex.Matches(html, AppData.LocaleName, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    For Each carmatch As Match In mcol
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        ' The slug is whatever follows the last "=" in the trimmed link. Slugs
                        ' already seen on earlier pages are skipped, so repeated entries are
                        ' listed once.
                        Dim slug As String = carmatch.Groups(TextResources.GetText(-352530430)).Value.Trim.Split("="c).Last
                        If Not l.Contains(slug) Then
                            l.Add(slug)
                            Dim slg As String = Nothing
                            Try
                                Dim hs As JObject = DirectCast(JsonConvert.DeserializeObject(Functions.GetSource(String.Concat(TextResources.GetText(-352535121), slug), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)), JObject)
                                hs.SelectToken(TextResources.GetText(-352535044)).Where(Function(x) CStr(x(TextResources.GetText(-352583537))) = TextResources.GetText(-352583430)).Take(1).ElementAtOrDefault(0).SelectToken(TextResources.GetText(-352535096)).ToString()
                                ' Looks up the slug with a separate request and takes a date from
                                ' the first entry whose type matches a resource value. Any failure
                                ' leaves slg as Nothing.
                                slg = hs.SelectToken(TextResources.GetText(-352535044)).Where(Function(x) CStr(x(TextResources.GetText(-352583537))) = TextResources.GetText(-352583430)).Take(1).ElementAtOrDefault(0).SelectToken(TextResources.GetText(-352535550)).ToString()
                            Catch ex As Exception
                            End Try
                            Dim view As TimeSpan = New TimeSpan()
                            Try
                                ' The duration is parsed against two resource formats. When
                                ' neither matches, the zero TimeSpan set just above is kept.
                                view = TimeSpan.ParseExact(carmatch.Groups(TextResources.GetText(-352532298)).Value.Trim, New String() {TextResources.GetText(-352535461), TextResources.GetText(-352535480)}, Functions.Culture)
                            Catch ex As Exception
                            End Try
                            Dim lvi As New ChannelListItem
                            lvi.Comment2 = e.BaseUrl
                            lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                            lvi.Source2 = WebUtility.HtmlDecode(carmatch.Groups(TextResources.GetText(-352572656)).Value.Trim)
                            lvi.Text = lvi.Source2
                            lvi.Identifier2 = carmatch.Groups(TextResources.GetText(-352530430)).Value.Trim
                            lvi.Title2 = slug
                            lvi.Url2 = carmatch.Groups(TextResources.GetText(-352529440)).Value.Trim
                            ' DateTime.MinValue marks a missing date. The check below then leaves
                            ' the date and genre columns empty for such items.
                            lvi.Created2 = If(slg IsNot Nothing, DateTime.Parse(slg), DateTime.MinValue)
                            lvi.Genre2 = WebUtility.HtmlDecode(carmatch.Groups(TextResources.GetText(-352529535)).Value.Trim)
                            lvi.Duration2 = view
                            If lvi.Created2 <> DateTime.MinValue Then
                                Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                            Else
                                lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, String.Empty})
                            End If
                            lvi.ToolTipText = lvi.Genre2
                            e.ReportProgress(0, lvi)
                            e.ItemCount += 1
                        End If
                    Next
                    pageNumber += 1
                Loop
            Case 24
                e.BaseUrl = AppData.ProfileName
                html = Functions.GetSource(e.BaseUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub
                Dim doc As New HtmlAgilityPack.HtmlDocument
                doc.LoadHtml(html)
                Dim urls As New List(Of String)
                ' Reads every listing node from one page of e.BaseUrl. There is no paging in this
                ' branch.
                Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes(TextResources.GetText(-352535371))
                If nodes Is Nothing Then Exit Sub
                For Each nd As HtmlNode In nodes
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim cat As String = nd.SelectSingleNode(TextResources.GetText(-352535395)).Attributes(TextResources.GetText(-352535334)).Value
                    ' subIndex 0 lists every node. Any other value keeps only nodes whose category
                    ' attribute contains AppData.PlaybackLabels(subIndex).
                    If subIndex <= 0 OrElse cat.Contains(AppData.PlaybackLabels(CInt(subIndex))) Then
                        Dim url As String = New Uri(New Uri(AppData.ProfileName), nd.SelectSingleNode(TextResources.GetText(-352583616)).Attributes(TextResources.GetText(-352527887)).Value).ToString
                        Dim title As String = nd.SelectSingleNode(TextResources.GetText(-352535354)).InnerText.Trim
                        title = Regex.Replace(title, TextResources.GetText(-352534734), TextResources.GetText(-352572549))
                        Dim image_url As String = nd.SelectSingleNode(TextResources.GetText(-352534722)).Attributes(TextResources.GetText(-352534757)).Value
                        ' The absolute URL is the de-duplication key, so the same programme
                        ' appearing in several blocks of the page is listed once.
                        If Not urls.Contains(url) Then
                            urls.Add(url)
                            ' The title is split on two resource separators with empty parts
                            ' removed. The first part is cleaned, lower-cased and capitalised, and
                            ' a non-empty second part is treated the same way and joined with a
                            ' separator. For example, "SHOW" and "PART TWO" become "Show", the
                            ' separator, then "Part two".
                            Dim splitted() As String = title.Split(New String() {TextResources.GetText(-352534769), TextResources.GetText(-352534664)}, StringSplitOptions.RemoveEmptyEntries)
                            Dim t1 As String = WebUtility.HtmlDecode(Regex.Replace(splitted(0), TextResources.GetText(-352533009), String.Empty)).Trim
                            Dim c() As Char = t1.ToLower.ToCharArray
                            c(0) = Char.ToUpper(c(0))
                            t1 = New String(c)
                            ' Only an exact two-part split adds the second part. A title that
                            ' splits into three or more parts keeps just the first.
                            If splitted.Count = 2 Then
                                Dim secondPart As String = WebUtility.HtmlDecode(Regex.Replace(splitted(1), TextResources.GetText(-352533009), String.Empty)).Trim
                                If Not String.IsNullOrEmpty(secondPart) Then
                                    c = secondPart.ToLower.ToCharArray
                                    c(0) = Char.ToUpper(c(0))
                                    t1 = String.Concat(t1, TextResources.GetText(-352529583), New String(c))
                                End If
                            End If
                            Dim lvi As New ChannelListItem
                            lvi.Comment2 = e.BaseUrl
                            lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                            lvi.Source2 = t1
                            lvi.Identifier2 = url
                            lvi.Url2 = image_url
                            lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, String.Empty})
                            lvi.ToolTipText = lvi.Genre2
                            lvi.Text = lvi.Source2
                            e.ReportProgress(0, lvi)
                            e.ItemCount += 1
                        End If
                    End If
                Next
                Exit Sub
            Case 26
                ' The feed URL is a resource prefix plus Item2 of
                ' AppData.LocalizedPairs(subIndex), requested without a proxy.
                Dim feed As String = Functions.GetSource(String.Concat(TextResources.GetText(-352534684), AppData.LocalizedPairs(CInt(subIndex)).Item2), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If String.IsNullOrEmpty(feed) Then Exit Sub
                Dim json As JToken = JToken.Parse(feed)
                If json Is Nothing Then Exit Sub
                Dim pcol As JToken = json.SelectToken(TextResources.GetText(-352534713))
                Dim scol As JToken = json.SelectToken(TextResources.GetText(-352534533))
                If scol Is Nothing Then Exit Sub
                Dim all As List(Of JToken) = scol.ToList
                ' The primary entry is placed before the secondary list, so it is requested and
                ' listed first.
                all.Insert(0, pcol)
                For Each entry As JToken In all
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim lchanserieId As String = entry.Value(Of String)(TextResources.GetText(-352529936))
                    Dim url As String = String.Format(TextResources.GetText(-352535013), lchanserieId)
                    feed = Functions.GetSource(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    json = JToken.Parse(feed)
                    ' Each entry's id gives a detail request. Details whose type field differs
                    ' from the expected resource value are skipped, as are details without a show
                    ' object, a show title or a season name.
                    If json Is Nothing OrElse json.Value(Of String)(TextResources.GetText(-352572868)) <> TextResources.GetText(-352583465) Then Continue For
                    Dim shows As JToken = json.SelectToken(TextResources.GetText(-352534957))
                    If shows Is Nothing Then Continue For
                    Dim shNm As String = shows.Value(Of String)(TextResources.GetText(-352572656))
                    If shNm Is Nothing Then Continue For
                    shNm = Regex.Replace(shNm, TextResources.GetText(-352531102), String.Empty, RegexOptions.IgnoreCase)
                    Dim date_Pub As Date = json.SelectToken(TextResources.GetText(-352534912)).Value(Of DateTime)()
                    ' The publication time arrives in UTC and is shown in
                    ' AppConfig.ServerTimeZone.
                    date_Pub = TimeZoneInfo.ConvertTimeFromUtc(date_Pub, AppConfig.ServerTimeZone)
                    Dim more As JToken = shows.SelectToken(TextResources.GetText(-352583465))
                    Dim url0 As String = String.Format(TextResources.GetText(-352534795), lchanserieId)
                    Dim sName As String = more.Value(Of String)(TextResources.GetText(-352534832))
                    If sName Is Nothing Then Continue For
                    Dim id As Integer = more.Value(Of Integer)(TextResources.GetText(-352532298))
                    Dim img_ As String = more.SelectToken(TextResources.GetText(-352534820)).Value(Of String)(TextResources.GetText(-352530992))
                    ' The field read into id is a second count, and it becomes the duration. For
                    ' example, 3600 gives 01:00:00.
                    Dim s_Num As TimeSpan = TimeSpan.FromSeconds(id)
                    Dim s_Name As String = sName
                    Dim lvi As New ChannelListItem
                    lvi.Comment2 = e.BaseUrl
                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                    lvi.Text = shNm
                    lvi.Source2 = lvi.Text
                    lvi.Created2 = date_Pub
                    lvi.Url2 = img_
                    lvi.Identifier2 = url0
                    lvi.Title2 = s_Name
                    lvi.Subtitle2 = Nothing
                    lvi.Duration2 = s_Num
                    lvi.Expanded2 = False
                    lvi.Rank2 = CUInt(e.ItemCount * 100)
                    Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                    c(0) = Char.ToUpper(c(0))
                    lvi.SubItems.AddRange(New String() {lvi.Text, New String(c), lvi.Genre2})
                    e.ReportProgress(0, lvi)
                    e.ItemCount += 1
                Next
                Exit Sub
            Case 27
                Dim listJson As String = Functions.GetSource(AppData.FallbackPairs(CInt(subIndex)).Item2, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(listJson) Then Exit Sub
                ' Items sit under one resource key of the downloaded JSON. A missing key ends the
                ' branch with nothing listed.
                Dim items As JToken = JToken.Parse(listJson).SelectToken(TextResources.GetText(-352530898))
                If items Is Nothing Then Exit Sub
                For Each it As JToken In items
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    ' Only items whose type field equals the resource value are listed. Others are
                    ' passed over silently.
                    If it.Value(Of String)(TextResources.GetText(-352572868)) = TextResources.GetText(-352583465) Then
                        Dim title As String = it.Value(Of String)(TextResources.GetText(-352572656))
                        title = title.Trim
                        Dim link As String = it.Value(Of String)(TextResources.GetText(-352536271))
                        Dim image As String = it.SelectTokens(TextResources.GetText(-352536287)).First().Value(Of String)(TextResources.GetText(-352536311))
                        ' Image paths are resolved against a fixed resource base, so relative
                        ' paths become absolute and absolute ones are kept.
                        image = New Uri(New Uri(TextResources.GetText(-352536196)), image).ToString
                        Dim seconds As Integer = it.Value(Of Integer)(TextResources.GetText(-352536255))
                        ' Seconds since 1970-01-01 give the publication time, with no time-zone
                        ' conversion applied.
                        Dim published As DateTime = New DateTime(1970, 1, 1).AddSeconds(seconds)
                        Dim description As String = it.Value(Of String)(TextResources.GetText(-352529535))
                        description = description.Trim
                        Dim videoId As String = it.SelectTokens(TextResources.GetText(-352536132)).First().Value(Of String)(TextResources.GetText(-352536188))
                        Dim channelUrl As String = it.SelectToken(TextResources.GetText(-352536075)).Value(Of String)(TextResources.GetText(-352530430))
                        Dim lvi As New ChannelListItem
                        lvi.Comment2 = e.BaseUrl
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Text = title
                        lvi.Source2 = lvi.Text
                        lvi.Url2 = image
                        lvi.Genre2 = description
                        lvi.Created2 = published
                        lvi.Identifier2 = link
                        lvi.Title2 = videoId
                        lvi.Notes2 = channelUrl
                        Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                        c(0) = Char.ToUpper(c(0))
                        lvi.SubItems.AddRange(New String() {lvi.Text, New String(c), lvi.Genre2})
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    End If
                Next
                Exit Sub
            Case 32
                ' With no ids configured there is nothing to search, so no workers are started.
                If AppData.IncludedIds.Count = 0 Then Exit Sub
                e.BaseUrl = TextResources.GetText(-352536542)
                e.TotalItems = CUInt(AppData.NumericIds(CInt(subIndex)))
                ' Pages hold 20 results. With 95 results, PageCount is Ceiling(4.75), which is 5.
                ' BatchCount is Ceiling(PageCount / _retryDelay) + 1, so with _retryDelay at 2
                ' that is Ceiling(2.5) + 1, which is 4.
                e.PageCount = CUInt(Math.Ceiling(e.TotalItems / 20))
                e.BatchCount = CUInt(Math.Ceiling(e.PageCount / _retryDelay) + 1)
                Dim pp As UInteger = e.BatchCount
                For i As UInteger = 1 To pp
                    e.CompletedCount = 0
                    e.BatchDone.Reset()
                    ' Batch i covers pages (i - 1) * _retryDelay + 1 through i * _retryDelay. With
                    ' _retryDelay at 2, batch 1 requests pages 1 and 2 and batch 3 requests pages
                    ' 5 and 6.
                    Dim startA As UInteger = CUInt(i * _retryDelay - _retryDelay + 1)
                    Dim endA As UInteger = i * _retryDelay
                    For page As UInteger = startA To endA
                        If e.CancellationPending Then Exit Sub
                        ' Each page gets its own MessageReader worker, which is handed the
                        ' request, the page index, the query URL, a footer, UTF-8 encoding,
                        ' compression and a header. Page 1 uses the bare URL and later pages add a
                        ' resource page suffix. RunSearch and OnSearchCompleted handle its work
                        ' and completion.
                        Dim wrkr As New MessageReader
                        wrkr.SetRequest(e)
                        wrkr.SetChunkIndex(page)
                        wrkr.SetInputText(String.Format(TextResources.GetText(-352536549), AppData.IncludedIds(CInt(subIndex)), If(page > 1, String.Concat(TextResources.GetText(-352536451), CStr(page)), Nothing)))
                        wrkr.SetFooter(AppData.ProfileId)
                        wrkr.SetTextEncoding(Encoding.UTF8)
                        wrkr.SetIsCompressed(True)
                        wrkr.SetHeader(TextResources.GetText(-352536466))
                        AddHandler wrkr.DoWork, AddressOf RunSearch
                        AddHandler wrkr.RunWorkerCompleted, AddressOf OnSearchCompleted
                        wrkr.RunWorkerAsync()
                    Next
                    ' Blocks this thread until BatchDone is signalled. BatchDone and
                    ' CompletedCount were reset before the batch's workers started, so no state
                    ' from the previous batch carries over. Cancellation is checked again after
                    ' the wait.
                    e.BatchDone.WaitOne()
                    If e.CancellationPending Then Exit Sub
                Next
                Return
            Case 48
                If AppData.DeviceNotes.Count = 0 Then Exit Sub
                e.BaseUrl = AppData.DeviceOs
                Dim i As Integer = 1
                Dim max As Integer = 0
                Do
                    html = Functions.GetSource(String.Format(TextResources.GetText(-352536392), AppData.DeviceNotes(CInt(subIndex)), i), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If Not String.IsNullOrEmpty(html) Then
                        Dim json As JToken = JToken.Parse(html)
                        ' The page count is worked out once, from the first response: total items
                        ' divided by items per page, rounded up. For example, 45 items at 20 per
                        ' page gives 3 pages.
                        If max = 0 Then
                            Dim nbByPage As Integer = json.SelectToken(TextResources.GetText(-352536401)).Value(Of Integer)()
                            max = Convert.ToInt32(Math.Ceiling(json.SelectToken(TextResources.GetText(-352536333)).Value(Of Integer)() / nbByPage))
                        End If
                        Dim shows As JToken = json.SelectToken(TextResources.GetText(-352536340))
                        ' A page with no shows array, or an empty one, ends the branch.
                        If shows Is Nothing OrElse shows.Count() = 0 Then Exit Sub
                        For x As Integer = 0 To shows.ToArray().Length - 1
                            If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                            Dim show As JToken = shows(x)
                            Dim imgs As JToken = show.SelectToken(TextResources.GetText(-352536377))
                            ' Shows are listed only when a numeric field reads 2 or more. A show
                            ' without that field is skipped.
                            If imgs IsNot Nothing AndAlso imgs.Value(Of Integer)() >= 2 Then
                                Dim duration As TimeSpan = TimeSpan.Parse(show.SelectToken(TextResources.GetText(-352532298)).Value(Of String)())
                                Dim dt_publi As JToken = show.SelectToken(TextResources.GetText(-352535756))
                                Dim dt_publi1 As JToken = show.SelectToken(TextResources.GetText(-352535771))
                                Dim date_pub As Date
                                ' The publication date comes from the first of two fields that is
                                ' present.
                                If dt_publi IsNot Nothing Then
                                    date_pub = dt_publi.Value(Of DateTime)()
                                Else
                                    date_pub = dt_publi1.Value(Of DateTime)()
                                End If
                                ' Series and episode data are read by position x from parallel
                                ' arrays in the page JSON, through indexed resource paths, so
                                ' those arrays must line up with the shows array.
                                Dim serie As JToken = json.SelectToken(String.Format(TextResources.GetText(-352535778), x))
                                Dim episode As JToken = json.SelectToken(String.Format(TextResources.GetText(-352535687), x))
                                Dim slug As String = serie.SelectToken(TextResources.GetText(-352572656)).Value(Of String)()
                                Dim epi As String = serie.SelectToken(TextResources.GetText(-352535720)).Value(Of String)()
                                Dim id As String = serie.SelectToken(TextResources.GetText(-352529359)).Value(Of String)()
                                ' The table has 13 rows, each holding a replacement and a pattern.
                                ' Each pattern is wrapped in a fixed resource prefix and suffix to
                                ' form a regex, and every match in the lower-cased text is
                                ' replaced by the row's first value.
                                Dim ds(,) As String = {{TextResources.GetText(-352566025), TextResources.GetText(-352535735)}, {TextResources.GetText(-352535622), TextResources.GetText(-352535645)}, {TextResources.GetText(-352535637), TextResources.GetText(-352535661)}, {TextResources.GetText(-352535653), TextResources.GetText(-352535677)}, {TextResources.GetText(-352535666), TextResources.GetText(-352535562)}, {TextResources.GetText(-352566137), TextResources.GetText(-352535555)}, {TextResources.GetText(-352578135), TextResources.GetText(-352535579)}, {TextResources.GetText(-352535594), TextResources.GetText(-352535585)}, {TextResources.GetText(-352535612), TextResources.GetText(-352535604)}, {TextResources.GetText(-352566017), TextResources.GetText(-352536005)}, {TextResources.GetText(-352551626), TextResources.GetText(-352536032)}, {TextResources.GetText(-352536020), TextResources.GetText(-352536043)}, {TextResources.GetText(-352536062), TextResources.GetText(-352536053)}}
                                epi = epi.ToLower
                                For ii As Integer = 0 To ds.GetLength(0) - 1
                                    Dim i1 As String = ds(ii, 1) : Dim i2 As String = ds(ii, 0)
                                    epi = Regex.Replace(epi, String.Concat(TextResources.GetText(-352578390), i1, TextResources.GetText(-352535949)), i2)
                                Next
                                ' The identifier joins a resource prefix, the rewritten text, a
                                ' separator and the series id.
                                Dim desc As String = String.Concat(TextResources.GetText(-352535944), epi, TextResources.GetText(-352557445), id)
                                Dim lvi As New ChannelListItem
                                lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                                lvi.Created2 = date_pub
                                lvi.Source2 = CStr(episode)
                                lvi.Comment2 = e.BaseUrl
                                lvi.Genre2 = slug
                                lvi.Duration2 = duration
                                lvi.Identifier2 = desc
                                Dim img As JToken = serie.SelectToken(TextResources.GetText(-352535987))
                                If img IsNot Nothing Then lvi.Url2 = img.Value(Of String)()
                                Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                                lvi.Text = lvi.SubItems(1).Text
                                e.ReportProgress(0, lvi)
                                e.ItemCount += 1
                            End If
                        Next
                        ' Stops after the page whose number equals the computed count. Otherwise
                        ' the page number is raised and the next page is requested.
                        If i = max Then Exit Sub
                        i += 1
                    Else
                        ' An empty response also ends the branch, through Exit Do, since nothing
                        ' follows the loop in this Case.
                        Exit Do
                    End If
                Loop
            Case 68
                html = Functions.GetSource(TextResources.GetText(-352538615), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If Not String.IsNullOrEmpty(html) Then
                    Dim doc As New HtmlAgilityPack.HtmlDocument
                    doc.LoadHtml(html)
                    For pageIndex As Integer = 0 To CInt(doc.DocumentNode.SelectSingleNode(TextResources.GetText(-352538515)).InnerText)
                        html = Functions.GetSource(String.Concat(TextResources.GetText(-352538460), CStr(pageIndex)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                        Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes(TextResources.GetText(-352538382))
                        If nodes Is Nothing Then Exit Sub
                        For Each node As HtmlNode In nodes
                        Next
                    Next
                End If
            Case 99
                Dim response As String = Functions.GetSource(TextResources.GetText(-352526425), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(response) Then Exit Sub
                ' A configuration document names the schedule URL. A missing token ends the branch
                ' before any schedule is requested.
                Dim configToken As JToken = JToken.Parse(response).SelectToken(TextResources.GetText(-352526398))
                If configToken Is Nothing Then Exit Sub
                Dim scheduleUrl As String = configToken.Value(Of String)()
                response = Functions.GetSource(scheduleUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(response) Then Exit Sub
                Dim days As JToken = JToken.Parse(response).SelectToken(TextResources.GetText(-352529812))
                Dim channelKey As String = AppData.ChannelPairs(CInt(subIndex)).Item2
                ' Days are visited newest first, so recent programmes are reported before older
                ' ones.
                For Each day As JToken In days.OrderByDescending(Function(d) d.Value(Of DateTime)(TextResources.GetText(-352583601)))
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim dayUrl As String = day.Value(Of String)(TextResources.GetText(-352529730))
                    Dim dayDate As DateTime = day.Value(Of DateTime)(TextResources.GetText(-352583601))
                    ' Days later than tomorrow are skipped, because they cannot hold available
                    ' programmes yet.
                    If dayDate.Date <= Now.Date.AddDays(1) Then
                        response = Functions.GetSource(dayUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                        If Not String.IsNullOrEmpty(response) Then
                            ' A JSON path is built around Item2 of AppData.ChannelPairs(subIndex),
                            ' so only programmes of the selected channel are returned for the day.
                            For Each program As JToken In JToken.Parse(response).SelectTokens(String.Concat(TextResources.GetText(-352529756), channelKey, TextResources.GetText(-352529666)))
                                If Not e.IsBusy Or e.CancellationPending Then Return
                                Dim programUrl As String = program.Value(Of String)(TextResources.GetText(-352529730))
                                response = Functions.GetSource(programUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Encoding.UTF8, False, 0, False, e.UseProxy, Nothing, Nothing)
                                If Not String.IsNullOrEmpty(response) Then
                                    Dim programJson As JToken
                                    Try
                                        ' A programme response that is not valid JSON skips that
                                        ' programme instead of ending the listing.
                                        programJson = JToken.Parse(response)
                                    Catch ex As Exception
                                        Continue For
                                    End Try
                                    For Each video As JToken In programJson.SelectToken(TextResources.GetText(-352529692))
                                        If Not e.IsBusy Or e.CancellationPending Then Return
                                        Dim available As Boolean = False
                                        ' A video is listed only when one of its flags equals the
                                        ' resource availability value. Videos without an episode
                                        ' object are also skipped.
                                        For Each flag As JToken In video.SelectToken(TextResources.GetText(-352531149))
                                            If flag.Value(Of String)() = TextResources.GetText(-352531140) Then available = True
                                        Next
                                        If available Then
                                            Dim episode As JToken = video.SelectToken(TextResources.GetText(-352531155))
                                            If episode IsNot Nothing Then
                                                Dim episodeTitle As String = episode.Value(Of String)(TextResources.GetText(-352531193))
                                                Dim episodeUrl As String = episode.Value(Of String)(TextResources.GetText(-352529730))
                                                Dim title As String = video.Value(Of String)(TextResources.GetText(-352526670))
                                                Dim image As String = video.SelectToken(TextResources.GetText(-352531087)).First.Value(Of String)(TextResources.GetText(-352529730))
                                                Dim airDate As DateTime = video.Value(Of DateTime)(TextResources.GetText(-352583601))
                                                Dim genre As String = String.Empty
                                                Dim lvi As New ChannelListItem
                                                lvi.Comment2 = e.BaseUrl
                                                lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                                                lvi.Text = title
                                                lvi.Source2 = lvi.Text
                                                lvi.Url2 = image
                                                lvi.Genre2 = genre
                                                lvi.Created2 = airDate
                                                ' Identifier2 stays Nothing, and the episode URL is
                                                ' kept in Subtitle2 instead. Any later step that
                                                ' needs the address reads it from there.
                                                lvi.Identifier2 = Nothing
                                                lvi.Title2 = episodeTitle
                                                lvi.Subtitle2 = episodeUrl
                                                Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                                                c(0) = Char.ToUpper(c(0))
                                                lvi.SubItems.AddRange(New String() {lvi.Text, New String(c), lvi.Genre2})
                                                e.ReportProgress(0, lvi)
                                                e.ItemCount += 1
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                Next
                Exit Sub
            Case 84
                e.BaseUrl = AppData.RequestId
                html = Functions.GetSource(TextResources.GetText(-352535890), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub
                ' The whole listing sits in one Try. Any error ends the branch quietly and keeps
                ' the items already reported.
                Try
                    Dim jo As JObject = DirectCast(JsonConvert.DeserializeObject(html), JObject)
                    Dim ids As List(Of String)
                    Dim found As JToken = Nothing
                    ' A response without the expected array returns with nothing listed.
                    If Not jo.TryGetValue(TextResources.GetText(-352535834), found) Then Return
                    ids = New List(Of String)
                    For Each it As JObject In jo(TextResources.GetText(-352535834))
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        ' The id field is the de-duplication key, so an entry repeated in the
                        ' array is listed once.
                        If Not ids.Contains(it(TextResources.GetText(-352583465)).ToString) Then
                            ids.Add(it(TextResources.GetText(-352583465)).ToString)
                            Dim lvi As New ChannelListItem(CType(AppData.SelectedChannelIndex, AppData.Channel), CStr(it(TextResources.GetText(-352572656))), CStr(it(TextResources.GetText(-352535853))), it(TextResources.GetText(-352583465)).ToString, String.Concat(e.BaseUrl, TextResources.GetText(-352535870), it(TextResources.GetText(-352529348)).ToString), CStr(it(TextResources.GetText(-352530992))))
                            Try
                                ' A missing or non-numeric duration is ignored, and the item is
                                ' still listed.
                                lvi.Duration2 = TimeSpan.FromSeconds(CDbl(it(TextResources.GetText(-352532298))))
                            Catch ex As Exception
                            End Try
                            ' The primary date field is tried first. When it is missing or
                            ' unparseable, the fallback field is parsed instead. If that also
                            ' fails, the outer catch ends the listing.
                            Try
                                lvi.Created2 = DateTime.Parse(CStr(it(TextResources.GetText(-352537283))), Functions.Culture)
                                Dim c() As Char = lvi.Created2.ToString(AppConfig.GetProfilePath(), Functions.Culture).ToCharArray()
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                            Catch ex As Exception
                                lvi.Created2 = DateTime.Parse(CStr(it(TextResources.GetText(-352537316))), Functions.Culture)
                                Dim c() As Char
                                ' A fallback date ending in the resource marker hides the item and
                                ' is formatted with AppConfig.GetDefaultTitle(). Other fallback
                                ' dates use AppConfig.GetProfilePath().
                                If it(TextResources.GetText(-352537316)).ToString.EndsWith(TextResources.GetText(-352533474)) Then
                                    c = lvi.Created2.ToString(AppConfig.GetDefaultTitle(), Functions.Culture).ToCharArray()
                                    lvi.Visible2 = False
                                Else
                                    c = lvi.Created2.ToString(AppConfig.GetProfilePath(), Functions.Culture).ToCharArray()
                                End If
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                            End Try
                            lvi.Text = lvi.SubItems(1).Text
                            e.ReportProgress(0, lvi)
                            e.ItemCount += 1
                        End If
                    Next
                Catch ex As Exception
                End Try
                Exit Sub
            Case 85
                e.BaseUrl = AppData.RouteName
                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                ' A single page is requested: e.BaseUrl, a resource path and
                ' AppData.RoutePaths(subIndex). This branch has no paging.
                html = Functions.GetSource(String.Concat(e.BaseUrl, TextResources.GetText(-352538196), AppData.RoutePaths(CInt(subIndex))), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                If String.IsNullOrEmpty(html) Then Exit Sub
                Dim doc As New HtmlAgilityPack.HtmlDocument
                doc.LoadHtml(html)
                Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes(TextResources.GetText(-352538135))
                If nodes Is Nothing Then Exit Sub
                For Each node As HtmlNode In nodes
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim lvi As New ChannelListItem
                    lvi.Comment2 = e.BaseUrl
                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                    lvi.Source2 = node.SelectSingleNode(TextResources.GetText(-352529543)).FirstChild.InnerText
                    lvi.Text = lvi.Source2
                    lvi.Visible2 = False
                    ' Both the link and the image are resolved against Comment2, which holds
                    ' e.BaseUrl, so relative paths in the page become absolute.
                    lvi.Identifier2 = New Uri(New Uri(lvi.Comment2), node.SelectSingleNode(TextResources.GetText(-352583616)).Attributes(TextResources.GetText(-352527887)).Value).ToString
                    lvi.Url2 = New Uri(New Uri(lvi.Comment2), node.SelectSingleNode(TextResources.GetText(-352529569)).Attributes(TextResources.GetText(-352529592)).Value).ToString
                    lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, String.Empty})
                    e.ReportProgress(0, lvi)
                    e.ItemCount += 1
                Next
                Exit Sub
            Case 100
                e.BaseUrl = AppData.CorrelationId
                ' Each AppData.ResponseHeaders entry packs two values split on "^". For example,
                ' "Name^42" gives category "42", which goes into the URL.
                Dim category As String = AppData.ResponseHeaders(CInt(subIndex)).Split("^"c)(1)
                Dim categoryName As String = AppData.ResponseHeaders(CInt(subIndex)).Split("^"c)(0)
                Dim page As Integer = 1
                Do
                    ' Requests pages 1 to 100 without a proxy. The loop stops early when a page is
                    ' empty or has no matching nodes.
                    html = Functions.GetSource(String.Concat(TextResources.GetText(-352537229), category, TextResources.GetText(-352537251), CStr(page)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    Dim doc As New HtmlAgilityPack.HtmlDocument
                    doc.LoadHtml(html)
                    Dim nodes As HtmlNodeCollection = doc.DocumentNode.SelectNodes(TextResources.GetText(-352537173))
                    If nodes Is Nothing Then Exit Sub
                    For Each node As HtmlNode In nodes
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        Dim title As String = node.SelectSingleNode(TextResources.GetText(-352537096)).InnerText
                        Dim descNode As HtmlNode = node.SelectSingleNode(TextResources.GetText(-352537107))
                        Dim description As String = Nothing
                        If descNode IsNot Nothing Then description = descNode.InnerText
                        Dim videoId As String = node.GetAttributeValue(TextResources.GetText(-352537152), String.Empty)
                        Dim link As String = node.SelectSingleNode(TextResources.GetText(-352537550)).GetAttributeValue(TextResources.GetText(-352527887), String.Empty)
                        ' The date comes from an attribute of the date node and is parsed with
                        ' Functions.Culture. A missing node or attribute throws and ends the
                        ' branch.
                        Dim airDate As DateTime = DateTime.Parse(node.SelectSingleNode(TextResources.GetText(-352532981)).GetAttributeValue(TextResources.GetText(-352537540), String.Empty), Functions.Culture)
                        Dim duration As TimeSpan
                        ' Four resource formats are tried. When none matches, TryParseExact leaves
                        ' duration at zero instead of throwing.
                        TimeSpan.TryParseExact(node.SelectSingleNode(TextResources.GetText(-352537553)).InnerText, New String() {TextResources.GetText(-352537493), TextResources.GetText(-352537505), TextResources.GetText(-352537422), TextResources.GetText(-352537439)}, Nothing, TimeSpanStyles.None, duration)
                        Dim image As String = node.SelectSingleNode(TextResources.GetText(-352537449)).GetAttributeValue(TextResources.GetText(-352537363), String.Empty)
                        ' Takes the last comma-separated candidate of the image attribute and
                        ' keeps the text before its first space. For example, "a.jpg 1x,b.jpg 2x"
                        ' gives "b.jpg".
                        image = image.Split(","c).Last().Split(" "c)(0)
                        Dim lvi As New ChannelListItem
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = title
                        lvi.Text = lvi.Source2
                        lvi.Description2 = description
                        lvi.Title2 = videoId
                        lvi.Comment2 = e.BaseUrl
                        lvi.Identifier2 = link
                        lvi.Url2 = image
                        lvi.Created2 = airDate
                        lvi.Duration2 = duration
                        lvi.Genre2 = lvi.Description2
                        Dim c() As Char = lvi.Created2.ToString(AppConfig.GetProfilePath(), Functions.Culture).ToCharArray()
                        c(0) = Char.ToUpper(c(0))
                        lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                        lvi.Text = lvi.Source2
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    Next
                    page += 1
                Loop While page <= 100
                Return
            Case 101
                e.BaseUrl = AppData.ErrorDetail
                Dim page As Integer = 1
                Dim seenIds As New List(Of String)
                Dim seenKeys As New List(Of String)
                Do
                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                    ' The page URL is e.BaseUrl, AppData.ErrorHints(subIndex) and the page number.
                    html = Functions.GetSource(String.Concat(e.BaseUrl, AppData.ErrorHints(CInt(subIndex)), CStr(page)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                    If String.IsNullOrEmpty(html) Then Exit Sub
                    Dim lastPage As Integer = 1
                    Try
                        ' RightToLeft makes the regex find the last pagination link first, and its
                        ' group 1 gives the last page number. When it is missing or not numeric,
                        ' lastPage stays 1.
                        lastPage = CInt(Regex.Match(html, TextResources.GetText(-352537405), RegexOptions.IgnoreCase Or RegexOptions.RightToLeft).Groups(1).Value)
                    Catch ex As Exception
                    End Try
                    ' Pages lacking the resource marker text end the branch, as does an empty
                    ' response.
                    If Not html.Contains(TextResources.GetText(-352536798)) Then Exit Sub
                    ' The item pattern comes from AppData.RetryPolicy. One named group holds a
                    ' block from which link, description and numeric video id are pulled with
                    ' further regexes.
                    Dim matches As MatchCollection = Regex.Matches(html, AppData.RetryPolicy, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Singleline)
                    For Each m As Match In matches
                        If Not e.IsBusy Or e.CancellationPending Then Return
                        Dim link As String = Regex.Match(m.Groups(TextResources.GetText(-352529936)).Value, TextResources.GetText(-352536792), RegexOptions.IgnoreCase).Groups(1).Value
                        Dim description As String = Regex.Match(m.Groups(TextResources.GetText(-352529936)).Value, TextResources.GetText(-352536804), RegexOptions.IgnoreCase).Groups(1).Value
                        Dim videoId As Integer = CInt(Regex.Match(m.Groups(TextResources.GetText(-352529936)).Value, TextResources.GetText(-352536719), RegexOptions.IgnoreCase).Groups(1).Value)
                        ' Items are de-duplicated twice: once by video id, then by a key made of
                        ' the title and five image-path segments. The same content published under
                        ' another id is therefore listed once.
                        If Not seenIds.Contains(CStr(videoId)) Then
                            seenIds.Add(CStr(videoId))
                            Dim parts() As String = m.Groups(TextResources.GetText(-352529440)).Value.Split("/"c)
                            Dim duration As String = m.Groups(TextResources.GetText(-352532298)).Value
                            If Not seenKeys.Contains(String.Concat(m.Groups(TextResources.GetText(-352572656)).Value, parts(1), parts(2), parts(3), parts(4), parts(5))) Then
                                seenKeys.Add(String.Concat(m.Groups(TextResources.GetText(-352572656)).Value, parts(1), parts(2), parts(3), parts(4), parts(5)))
                                ' Durations whose minutes part exceeds 59 are rewritten with an
                                ' hours part. For example, "75:30" becomes 1 hour, 15 minutes and
                                ' 30 seconds, joined with the resource separator.
                                If Regex.IsMatch(duration, TextResources.GetText(-352536724)) AndAlso Convert.ToInt32(duration.Split(":"c)(0)) > 59 Then
                                    Dim minutes As Integer = Convert.ToInt32(duration.Split(":"c)(0))
                                    Dim hours As Integer = CInt(Math.Floor(minutes / 60))
                                    duration = String.Concat(CStr(hours), TextResources.GetText(-352567664), CStr(minutes - hours * 60), TextResources.GetText(-352567664), duration.Split(":"c)(1))
                                End If
                                Dim lvi As New ChannelListItem
                                lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                                lvi.Source2 = WebUtility.HtmlDecode(m.Groups(TextResources.GetText(-352572656)).Value)
                                lvi.Description2 = WebUtility.HtmlDecode(description)
                                lvi.Title2 = CStr(videoId)
                                lvi.Comment2 = e.BaseUrl
                                lvi.Identifier2 = String.Concat(e.BaseUrl, link)
                                lvi.Url2 = String.Concat(e.BaseUrl, m.Groups(TextResources.GetText(-352529440)).Value)
                                ' Segments 1 to 5 of the image path are year, month, day, hour and
                                ' minute, which gives the publication time to the minute.
                                lvi.Created2 = New DateTime(CInt(parts(1)), CInt(parts(2)), CInt(parts(3)), CInt(parts(4)), CInt(parts(5)), 0)
                                ' The rewritten duration is parsed against four resource formats.
                                ' A value matching none of them throws and ends the branch.
                                lvi.Duration2 = TimeSpan.ParseExact(duration, New String() {TextResources.GetText(-352536740), TextResources.GetText(-352536756), TextResources.GetText(-352535480), TextResources.GetText(-352536641)}, Functions.Culture)
                                lvi.Genre2 = lvi.Description2
                                Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                                lvi.Text = lvi.Source2
                                e.ReportProgress(0, lvi)
                                e.ItemCount += 1
                            End If
                        End If
                    Next
                    ' subIndex 0 stops after page 300. Other sub-lists stop at the last page found
                    ' through the pagination regex, or after page 1 when it was not found.
                    If (subIndex = 0 AndAlso page >= 300) OrElse (subIndex > 0 AndAlso page = lastPage) Then Exit Sub
                    page += 1
                Loop
            Case 102
                e.BaseUrl = AppData.ConnectTimeout
                ' ApiStreamProvider.FetchConfig supplies the groups and their videos. A Nothing
                ' result ends the branch.
                Dim jo As JObject = ApiStreamProvider.FetchConfig()
                If jo Is Nothing Then Exit Sub
                For Each it As JObject In jo(TextResources.GetText(-352528995))
                    ' subIndex 0 lists every group. Other values keep only the group whose name
                    ' equals AppData.PortNames(subIndex).
                    If subIndex > 0 AndAlso CStr(it(TextResources.GetText(-352529009))) <> AppData.PortNames(CInt(subIndex)) Then Continue For
                    ' Only videos whose boolean flag is true are fetched.
                    For Each video As JObject In it(TextResources.GetText(-352536661)).Where(Function(x) CBool(x(TextResources.GetText(-352583446))))
                        ' Each video's detail is fetched with the option off first. When a key is
                        ' missing from the result, it is fetched again with the option on and
                        ' treated as a series of several episode lists rather than a single item.
                        Dim and1 As JObject = ApiStreamProvider.FetchJsonWithOption(CStr(video(TextResources.GetText(-352529730))), False)
                        If and1 Is Nothing Then Continue For
                        Dim epi As Boolean = True
                        If and1.Value(Of String)(TextResources.GetText(-352536679)) Is Nothing Then
                            epi = False
                            and1 = ApiStreamProvider.FetchJsonWithOption(CStr(video(TextResources.GetText(-352529730))), True)
                        End If
                        If epi Then
                            If Not e.IsBusy Or e.CancellationPending Then Return
                            Dim lvi As New ChannelListItem
                            lvi.Comment2 = e.BaseUrl
                            lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                            lvi.Source2 = CStr(and1(TextResources.GetText(-352526670)))
                            lvi.Genre2 = CStr(and1(TextResources.GetText(-352536696))(TextResources.GetText(-352536582)))
                            lvi.Visible2 = False
                            lvi.Url2 = CStr(and1(TextResources.GetText(-352536696))(TextResources.GetText(-352536600)))
                            lvi.Identifier2 = CStr(and1(TextResources.GetText(-352536613))(TextResources.GetText(-352536633)))
                            lvi.Duration2 = TimeSpan.FromSeconds(CDbl(and1(TextResources.GetText(-352536696))(TextResources.GetText(-352537035))))
                            Dim p As DateTime = Nothing
                            ' A date that does not parse leaves the date column empty, and the
                            ' item is still listed.
                            If DateTime.TryParse(CStr(and1(TextResources.GetText(-352536696))(TextResources.GetText(-352537050))), Functions.Culture, DateTimeStyles.None, p) Then
                                lvi.Created2 = p
                                Dim c() As Char = lvi.Created2.ToString(TextResources.GetText(-352580143), Functions.Culture).ToCharArray()
                                c(0) = Char.ToUpper(c(0))
                                lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                            Else
                                lvi.SubItems.AddRange(New String() {lvi.Source2, String.Empty, lvi.Genre2})
                            End If
                            lvi.Text = lvi.Source2
                            e.ReportProgress(0, lvi)
                            e.ItemCount += 1
                        Else
                            For Each ep As JObject In and1.SelectToken(TextResources.GetText(-352537072))
                                For Each ls As JObject In ep(TextResources.GetText(-352536661))
                                    If Not e.IsBusy Or e.CancellationPending Then Return
                                    ' For series episodes, the date is the first ten characters of
                                    ' the image file name, parsed against an exact resource
                                    ' format.
                                    Dim d As Date = Date.ParseExact(Path.GetFileNameWithoutExtension(CStr(ls(TextResources.GetText(-352536600)))).Substring(0, 10), TextResources.GetText(-352537084), Functions.Culture)
                                    Dim genres As String = CStr(ls(TextResources.GetText(-352536613))(TextResources.GetText(-352536633)))
                                    Dim lvi As New ChannelListItem
                                    lvi.Comment2 = e.BaseUrl
                                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                                    ' The title combines the series title with the last "/"
                                    ' segment of the episode's link.
                                    lvi.Source2 = String.Format(TextResources.GetText(-352536971), video(TextResources.GetText(-352526670)), genres.Split("/"c).Last())
                                    lvi.Description2 = CStr(ls(TextResources.GetText(-352526670)))
                                    lvi.Genre2 = CStr(ls(TextResources.GetText(-352536696))(TextResources.GetText(-352536582)))
                                    lvi.Created2 = d
                                    lvi.Visible2 = False
                                    lvi.Url2 = CStr(ls(TextResources.GetText(-352536600)))
                                    lvi.Identifier2 = CStr(ls(TextResources.GetText(-352536613))(TextResources.GetText(-352536633)))
                                    lvi.Duration2 = TimeSpan.FromSeconds(CDbl(ls(TextResources.GetText(-352536696))(TextResources.GetText(-352537035))))
                                    Dim c() As Char = lvi.Created2.ToString(TextResources.GetText(-352580143), Functions.Culture).ToCharArray()
                                    c(0) = Char.ToUpper(c(0))
                                    lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                                    lvi.Text = lvi.Source2
                                    e.ReportProgress(0, lvi)
                                    e.ItemCount += 1
                                Next
                            Next
                        End If
                    Next
                Next
                Exit Sub
            Case 103
                If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                ' Item3 of the AppData.RouteTriples(subIndex) entry, when set, selects one
                ' resource URL template. Otherwise Item2 fills another.
                Dim root As String = AppData.RouteTriples(CInt(subIndex)).Item2
                Dim bc As String = AppData.RouteTriples(CInt(subIndex)).Item3
                If bc IsNot Nothing Then
                    html = Functions.GetSource(String.Format(TextResources.GetText(-352536985), bc), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                Else
                    html = Functions.GetSource(String.Format(TextResources.GetText(-352536914), root), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, e.UseProxy, Nothing, Nothing)
                End If
                If String.IsNullOrEmpty(html) Then Exit Sub
                Dim json As JToken = JToken.Parse(html)
                Dim replays As JToken = json.SelectToken(TextResources.GetText(-352528958))
                If replays Is Nothing OrElse Not replays.HasValues Then Exit Sub
                Dim image As String
                ' image is declared outside the loop and is reassigned only when the image token
                ' exists, so an entry without one reuses the previous entry's image.
                For Each it As JToken In replays
                    If Not e.IsBusy Or e.CancellationPending Then Return
                    Dim show As JToken = it.SelectToken(TextResources.GetText(-352536878))
                    If show IsNot Nothing Then
                        Dim id As String = show.Value(Of String)()
                        Dim imageToken As JToken = it.SelectToken(TextResources.GetText(-352536895))
                        If imageToken IsNot Nothing Then image = imageToken.Value(Of String)()
                        Dim date_ As JToken = it.SelectToken(TextResources.GetText(-352538319))
                        Dim audience As JToken = it.SelectToken(TextResources.GetText(-352572656))
                        Dim genres As JToken = it.SelectToken(TextResources.GetText(-352538330))
                        Dim subtitle As String = it.SelectToken(TextResources.GetText(-352529359)).Value(Of String)()
                        ' A genre, when present, is placed before the subtitle with a separator,
                        ' and the result always gets a resource prefix. This text becomes
                        ' Identifier2.
                        If genres IsNot Nothing Then subtitle = String.Concat(genres.Value(Of String)(), TextResources.GetText(-352557445), subtitle)
                        subtitle = String.Concat(TextResources.GetText(-352538346), subtitle)
                        Dim title As String = audience.Value(Of String)()
                        ' The title gets up to two date-related prefixes, each added through the
                        ' same resource format. The first date token is used when present.
                        ' Otherwise a second token is added and then, if present, a third is added
                        ' in front of it.
                        If date_ IsNot Nothing Then
                            title = String.Format(TextResources.GetText(-352532364), date_.Value(Of String)(), title)
                        Else
                            date_ = it.SelectToken(TextResources.GetText(-352538256))
                            If date_ IsNot Nothing Then
                                title = String.Format(TextResources.GetText(-352532364), date_.Value(Of String)(), title)
                                date_ = it.SelectToken(TextResources.GetText(-352538257))
                                If date_ IsNot Nothing Then
                                    title = String.Format(TextResources.GetText(-352532364), date_.Value(Of String)(), title)
                                End If
                            End If
                        End If
                        Dim descr As String = it.SelectToken(TextResources.GetText(-352529535)).Value(Of String)()
                        descr = WebUtility.HtmlDecode(descr)
                        ' Removes every match of a resource pattern from the HTML-decoded
                        ' description.
                        descr = Regex.Replace(descr, TextResources.GetText(-352538289), String.Empty)
                        Dim dat As Date = it.SelectToken(TextResources.GetText(-352538178)).Value(Of DateTime)()
                        Dim lvi As New ChannelListItem
                        lvi.Comment2 = e.BaseUrl
                        lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                        lvi.Source2 = title
                        lvi.Text = lvi.Source2
                        lvi.Created2 = dat
                        lvi.Identifier2 = subtitle
                        lvi.Title2 = id
                        lvi.Url2 = image
                        lvi.Genre2 = descr
                        Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                        c(0) = Char.ToUpper(c(0))
                        ' A blank description leaves the third column empty, even though Genre2
                        ' still holds it.
                        If String.IsNullOrWhiteSpace(descr) Then
                            lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), String.Empty})
                        Else
                            lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                        End If
                        e.ReportProgress(0, lvi)
                        e.ItemCount += 1
                    End If
                Next
                Exit Sub
            Case 104
                e.BaseUrl = AppData.ProxyScheme
                ' Item k of AppData.ProxyAllowList supplies the URL, and the same k later selects
                ' the section name in AppData.ProxyCookies. The two tables must stay aligned.
                html = Functions.GetSource(AppData.ProxyAllowList(CInt(subIndex)), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If String.IsNullOrEmpty(html) OrElse (Not e.IsBusy Or e.CancellationPending) Then Exit Sub
                ' The sections are read three keys deep. A missing key along the way throws and
                ' ends the method.
                Dim sections As JToken = DirectCast(JsonConvert.DeserializeObject(html), JObject)(TextResources.GetText(-352528390))(TextResources.GetText(-352528409))(TextResources.GetText(-352573664))
                ' Picks the first section whose title equals AppData.ProxyCookies(subIndex). First
                ' throws when none matches, so that name must be present in the response.
                Dim selected As JToken = sections.Where(Function(section) CStr(section(TextResources.GetText(-352572656))) = AppData.ProxyCookies(CInt(subIndex))).First()(TextResources.GetText(-352538151))(TextResources.GetText(-352573664))
                ' Keeps only entries whose array under the resource key is present and non-empty,
                ' because Notes2 below reads that array's first element.
                Dim jsonA2() As JToken = selected.Where(Function(by As JObject) by(TextResources.GetText(-352583465)) IsNot Nothing AndAlso by(TextResources.GetText(-352583465)).Count() > 0).ToArray()
                For Each collAuthor As JToken In jsonA2
                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                    Dim lvi As New ChannelListItem
                    lvi.Comment2 = e.BaseUrl
                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                    lvi.Source2 = CStr(collAuthor(TextResources.GetText(-352572656)))
                    lvi.Text = lvi.Source2
                    ' Seconds since 1970-01-01 UTC give Created2, a UTC DateTime that is formatted
                    ' as it stands.
                    lvi.Created2 = New DateTime(1970, 1, 1, 0, 0, 0, 0, DateTimeKind.Utc).AddSeconds(collAuthor.Value(Of Integer)(TextResources.GetText(-352538168)))
                    lvi.Genre2 = CStr(collAuthor(TextResources.GetText(-352538566)))
                    lvi.Notes2 = CStr(collAuthor.Value(Of JArray)(TextResources.GetText(-352583465)).First.Item(TextResources.GetText(-352573615)))
                    lvi.Identifier2 = CStr(collAuthor(TextResources.GetText(-352538586))(TextResources.GetText(-352538607)))
                    lvi.Url2 = CStr(collAuthor.Value(Of JArray)(TextResources.GetText(-352530992)).First.Item(TextResources.GetText(-352538594)))
                    Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                    c(0) = Char.ToUpper(c(0))
                    lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                    e.ReportProgress(0, lvi)
                    e.ItemCount += 1
                Next
                Return
            Case 105
                e.BaseUrl = AppData.ProxyUser
                ' This variant checks only that AppData.ProxyCookies is non-empty. Its source is a
                ' single fixed resource URL, and a section is then chosen by name exactly as in
                ' the previous Case.
                If AppData.ProxyCookies.Count = 0 Then Exit Sub
                html = Functions.GetSource(TextResources.GetText(-352528516), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                If String.IsNullOrEmpty(html) OrElse (Not e.IsBusy Or e.CancellationPending) Then Exit Sub
                Dim sections As JToken = DirectCast(JsonConvert.DeserializeObject(html), JObject)(TextResources.GetText(-352528390))(TextResources.GetText(-352528409))(TextResources.GetText(-352573664))
                Dim selected As JToken = sections.Where(Function(section) CStr(section(TextResources.GetText(-352572656))) = AppData.ProxyCookies(CInt(subIndex))).First()(TextResources.GetText(-352538151))(TextResources.GetText(-352573664))
                Dim jsonA2() As JToken = selected.Where(Function(by As JObject) by(TextResources.GetText(-352583465)) IsNot Nothing AndAlso by(TextResources.GetText(-352583465)).Count() > 0).ToArray()
                For Each collAuthor As JToken In jsonA2
                    If Not e.IsBusy Or e.CancellationPending Then Exit Sub
                    Dim lvi As New ChannelListItem
                    lvi.Comment2 = e.BaseUrl
                    lvi.Length2 = CUInt(AppData.SelectedChannelIndex)
                    lvi.Source2 = CStr(collAuthor(TextResources.GetText(-352572656)))
                    lvi.Text = lvi.Source2
                    lvi.Created2 = New DateTime(1970, 1, 1, 0, 0, 0, 0, DateTimeKind.Utc).AddSeconds(collAuthor.Value(Of Integer)(TextResources.GetText(-352538168)))
                    lvi.Genre2 = CStr(collAuthor(TextResources.GetText(-352538566)))
                    lvi.Notes2 = CStr(collAuthor.Value(Of JArray)(TextResources.GetText(-352583465)).First.Item(TextResources.GetText(-352573615)))
                    lvi.Identifier2 = CStr(collAuthor(TextResources.GetText(-352538586))(TextResources.GetText(-352538607)))
                    lvi.Url2 = CStr(collAuthor.Value(Of JArray)(TextResources.GetText(-352530992)).First.Item(TextResources.GetText(-352538594)))
                    Dim c() As Char = lvi.Created2.ToString(AppConfig.ProfilePath, Functions.Culture).ToCharArray()
                    c(0) = Char.ToUpper(c(0))
                    lvi.SubItems.AddRange(New String() {lvi.Source2, New String(c), lvi.Genre2})
                    e.ReportProgress(0, lvi)
                    e.ItemCount += 1
                Next
                Return
        End Select
    End Sub
End Class
