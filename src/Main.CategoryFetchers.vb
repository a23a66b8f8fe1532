' Fills the channel drop-down from remote lists, one category at a time, using three handlers per
' category. A Fetch handler downloads a page, parses it as JSON, HTML or regex matches, and passes
' each row to the worker's ReportProgress. A Collect handler casts that UserState to a fixed shape
' (string array, tuple, JToken or Match) and appends its parts to lists in AppData, so it only
' fits a Fetch handler that reports the same shape. Where a Collect handler fills two lists, it
' appends to both on every call, which keeps them index-aligned so a selector index also finds the
' companion value. The Show handlers take completion arguments and copy one list into the
' selector, but only while the worker's channel number still equals AppData.SelectedChannelIndex.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Main
    Inherits Form

    ''' <summary>
    ''' Expects a Tuple(Of String, String) payload; Item1 goes to DeviceTags and Item2 to
    ''' DeviceNotes in the same call, so both lists always have the same length.
    ''' </summary>
    Private Sub CollectNamePairs(sender As Object, e As ProgressChangedEventArgs)
        Dim data = DirectCast(e.UserState, Tuple(Of String, String))
        AppData.DeviceTags.Add(data.Item1)
        AppData.DeviceNotes.Add(data.Item2)
    End Sub

    Private Sub ShowNamePairs(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        ' Only a worker whose GetChannelNumber() still equals SelectedChannelIndex may touch the
        ' drop-down.
        ' Otherwise the rows stay in AppData but the current list is left as it is.
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            ' Counting DeviceNotes while listing DeviceTags gives the same result, because
            ' CollectNamePairs grows both lists together.
            If AppData.DeviceNotes.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.DeviceTags.ToArray())
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                ' With no rows the selector shows one placeholder entry, and its Enabled state is
                ' left as it was.
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports two-item string arrays, the payload shape that CollectNameValues casts to.
    ''' </summary>
    Private Sub FetchNameValuePairs(sender As DownloadWorker, e As DoWorkEventArgs)
        ' Any failure while fetching or reading the config, including a missing key, ends the
        ' listing quietly; rows already reported stay, and the worker still completes normally.
        Try
            Dim config As JObject = ApiStreamProvider.FetchConfig()

            ' The first row is a fixed label with Nothing as its second value, so it sits at index
            ' 0 ahead of every config entry.
            sender.ReportProgress(0, New String() {StringTable.aug(-352551658), Nothing})

            ' Each element under this key must be a JSON object, or the For Each cast throws and
            ' the catch ends the listing.
            For Each instance As JObject In config(StringTable.aug(-352528995))

                ' A missing key returns Nothing, and calling ToString on it throws, which also
                ' stops the loop early through the catch.
                sender.ReportProgress(0, New String() {instance(StringTable.aug(-352526670)).ToString(), instance(StringTable.aug(-352529009)).ToString()})

            Next

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' HostNames holds the text that is displayed; PortNames holds the value at the same index.
    ''' </summary>
    Private Sub CollectNameValues(sender As Object, e As ProgressChangedEventArgs)
        Dim data = DirectCast(e.UserState, String())
        AppData.HostNames.Add(data(0))
        AppData.PortNames.Add(data(1))
    End Sub

    Private Sub ShowNameValues(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        ' This uses the same stale-worker guard as ShowNamePairs.
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.PortNames.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.HostNames.ToArray())
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a two-level list: one row per top-level entry, followed at once by one row per child
    ''' of that entry, which are fetched with a separate request keyed by the entry's id.
    ''' </summary>
    Private Sub FetchTripleEntries(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim url As String = StringTable.aug(-352528902)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then
            ' A null or empty response adds no rows; a body that is not valid JSON throws from
            ' Parse.
            Dim entries As JToken = JToken.Parse(html).SelectToken(StringTable.aug(-352528958))
            If entries IsNot Nothing AndAlso entries.HasValues Then
                For Each entry As JToken In entries
                    Dim id As String = entry.Value(Of String)(StringTable.aug(-352529359))
                    Dim name As String = entry.Value(Of String)(StringTable.aug(-352572656))
                    Dim code As String = entry.Value(Of String)(StringTable.aug(-352529348))
                    ' The parent row has Nothing in its third slot, while child rows fill that
                    ' slot with the child's code.
                    sender.ReportProgress(0, New String() {name, code, Nothing})
                    ' Each parent costs one extra request, and an empty child response just leaves
                    ' that parent without child rows. For example, three parents with two children
                    ' each take 1 + 3 requests and produce 9 rows.
                    html = Functions.GetHTML(String.Format(StringTable.aug(-352529371), id), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                    If Not String.IsNullOrEmpty(html) Then
                        Dim children As JToken = JToken.Parse(html).SelectToken(StringTable.aug(-352529283))
                        If children IsNot Nothing AndAlso children.HasValues Then
                            For Each child As JToken In children
                                Dim childName As String = child.Value(Of String)(StringTable.aug(-352572656))
                                Dim childCode As String = child.Value(Of String)(StringTable.aug(-352529348))
                                ' The child label is formatted from the parent name and the child
                                ' name, and its second slot repeats the parent's code.
                                sender.ReportProgress(0, New String() {String.Format(StringTable.aug(-352529320), name, childName), code, childCode})
                            Next
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each three-string array becomes one tuple, so the label, the parent code and the child code
    ''' stay together at one index.
    ''' </summary>
    Private Sub CollectTripleEntries(sender As Object, e As ProgressChangedEventArgs)
        Dim data = DirectCast(e.UserState, String())
        AppData.RouteTriples.Add(New Tuple(Of String, String, String)(data(0), data(1), data(2)))
    End Sub

    Private Sub ShowTripleEntries(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.RouteTriples.Count > 0 Then
                ' Only the labels go into the drop-down; the codes stay in RouteTriples at the
                ' matching index.
                GetChannelSelector().Items.AddRange(AppData.RouteTriples.Select(Function(t) t.Item1).ToArray())
                GetChannelSelector().SelectedIndex = 0
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
                GetChannelSelector().SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' The address is AppData.RouteName followed by a fixed suffix, so RouteName must be set before
    ''' this worker runs.
    ''' </summary>
    Private Sub FetchHtmlLinks(sender As DownloadWorker, e As DoWorkEventArgs)

        Dim url As String = AppData.RouteName & StringTable.aug(-352529336)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then
            Dim doc As New HtmlDocument
            doc.LoadHtml(html)

            ' SelectNodes returns Nothing rather than an empty collection when nothing matches,
            ' which is why the check is needed.
            Dim urls As HtmlNodeCollection = doc.DocumentNode.SelectNodes(StringTable.aug(-352529222))
            If urls IsNot Nothing Then
                ' The Where drops matched nodes that lack the inner node, so they add no row.
                For Each node In urls.Select(Function(u) u.SelectSingleNode(StringTable.aug(-352583616))).Where(Function(n) n IsNot Nothing)
                    ' Slot 0 is an attribute value of the inner node, and slot 1 is the text of
                    ' that node's first child.
                    sender.ReportProgress(0, New String() {node.Attributes(StringTable.aug(-352529275)).Value, node.FirstChild.InnerText})
                Next
            End If
        End If

    End Sub

    Private Sub CollectHtmlLinks(sender As Object, e As ProgressChangedEventArgs)
        Dim data = DirectCast(e.UserState, String())
        ' RouteHosts is what the user sees, while RoutePaths keeps the attribute value at the same
        ' index.
        AppData.RoutePaths.Add(data(0))
        AppData.RouteHosts.Add(data(1))
    End Sub

    Private Sub ShowHtmlLinks(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.RoutePaths.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.RouteHosts.ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            ' Unlike the first three Show handlers, this one sets SelectedIndex to 0 once, after
            ' both branches.
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the element at index 2 of the array under the first key and reports each token inside
    ''' it unchanged; CollectJsonTokens picks out the fields.
    ''' </summary>
    Private Sub FetchJsonTokens(sender As DownloadWorker, e As DoWorkEventArgs)

        Dim url As String = StringTable.aug(-352529182)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then

            ' JObject.Parse needs the top-level value to be an object; an array or an invalid body
            ' throws.
            Dim json As JObject = JObject.Parse(html)

            ' Both the second key here and the field read in CollectJsonTokens use the same string
            ' from StringTable.
            For Each token As JToken In json(StringTable.aug(-352528603))(2)(StringTable.aug(-352528613))
                sender.ReportProgress(0, token)
            Next
        End If

    End Sub

    Private Sub CollectJsonTokens(sender As Object, e As ProgressChangedEventArgs)
        Dim token As JToken = DirectCast(e.UserState, JToken)
        AppData.RegionList.Add(CStr(token(StringTable.aug(-352528613))))
        ' Before it is stored, the display text has every occurrence of one substring replaced by
        ' another.
        AppData.LanguageList.Add(token(StringTable.aug(-352573246)).ToString().Replace(StringTable.aug(-352528635), StringTable.aug(-352551658)))
    End Sub

    Private Sub ShowJsonTokens(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.RegionList.Count > 0 Then
                ' LanguageList is displayed, and RegionList holds the value at the same index.
                GetChannelSelector().Items.AddRange(AppData.LanguageList.ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' DeserializeObject without a target type returns a JObject only for a top-level object, so
    ''' the DirectCast requires the body to be one.
    ''' </summary>
    Private Sub FetchDeserializedTokens(sender As DownloadWorker, e As DoWorkEventArgs)

        Dim url As String = StringTable.aug(-352528516)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then

            Dim json As JObject = DirectCast(JsonConvert.DeserializeObject(html), JObject)

            ' Three nested keys lead to the list, and each of its items is reported whole for
            ' CollectDeserializedTokens to read.
            For Each token As JToken In json(StringTable.aug(-352528390))(StringTable.aug(-352528409))(StringTable.aug(-352573664))
                sender.ReportProgress(0, token)
            Next
        End If

    End Sub

    Private Sub CollectDeserializedTokens(sender As Object, e As ProgressChangedEventArgs)
        Dim token As JToken = DirectCast(e.UserState, JToken)
        AppData.ProxyCookies.Add(CStr(token(StringTable.aug(-352583479))))
        ' Walks down four levels by taking the first child each time, then reads one key. On a
        ' JObject the first child is its first property, and a property's first child is its
        ' value.
        AppData.ProxyHeaders.Add(CStr(token(StringTable.aug(-352528429)).First.First.First.First(StringTable.aug(-352583537))))
    End Sub

    Private Sub ShowDeserializedTokens(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.ProxyCookies.Count > 0 Then
                ' ProxyHeaders supplies the display text; ProxyCookies keeps the value at the same
                ' index.
                GetChannelSelector().Items.AddRange(AppData.ProxyHeaders.ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The address starts with AppData.ProxyScheme, which CollectRegexMatches also puts in front of
    ''' each captured path.
    ''' </summary>
    Private Sub FetchRegexMatches(sender As DownloadWorker, e As DoWorkEventArgs)

        Dim url As String = AppData.ProxyScheme & StringTable.aug(-352528446)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then
            ' Singleline lets the dot match newlines, so one match can span several lines;
            ' IgnoreCase ignores letter case. Each Match object is reported as it is.
            For Each m As Match In Regex.Matches(html, StringTable.aug(-352528847), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                sender.ReportProgress(0, m)
            Next
        End If

    End Sub

    Private Sub CollectRegexMatches(sender As Object, e As ProgressChangedEventArgs)
        Dim m As Match = DirectCast(e.UserState, Match)
        ' Group 1 gets ProxyScheme prefixed to it, and group 2 becomes the display text. A group
        ' that did not take part in the match yields an empty string, not Nothing.
        AppData.ProxyAllowList.Add(AppData.ProxyScheme & m.Groups(1).Value)
        AppData.ProxyBypassList.Add(m.Groups(2).Value)
    End Sub

    Private Sub ShowRegexMatches(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.ProxyAllowList.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.ProxyBypassList.ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' If parsing fails, the method returns before any row is reported, and the Show handler then
    ''' gets empty lists and shows the placeholder.
    ''' </summary>
    Private Sub FetchArrayItems(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim url As String = StringTable.aug(-352528777)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then
            Dim json As JArray
            Try
                json = JArray.Parse(html)
            Catch ex As Exception
                Return
            End Try
            ' Only the first array element is read; every entry row repeats its group's name.
            Dim groups As JToken = json(0)
            For Each group As JToken In groups(StringTable.aug(-352528725))
                For Each entry As JToken In group(StringTable.aug(-352528313))
                    Dim groupName As String = group.Value(Of String)(StringTable.aug(-352572656))
                    Dim entryName As String = entry.Value(Of String)(StringTable.aug(-352572656))
                    Dim entryValue As String = entry.Value(Of String)(StringTable.aug(-352528738))

                    ' Each row is group name, entry name and entry value, the shape that
                    ' CollectArrayItems expects.
                    sender.ReportProgress(0, New String() {groupName, entryName, entryValue})
                Next
            Next
        End If
    End Sub

    Private Sub CollectArrayItems(sender As Object, e As ProgressChangedEventArgs)
        Dim data As String() = DirectCast(e.UserState, String())
        ' For example, group A and entry B become one label: A, then the separator, then B. The
        ' entry value goes to the parallel list at the same index.
        Dim id = String.Join(StringTable.aug(-352568273), New String() {data(0), data(1)})
        AppData.ChannelIdList.Add(id)
        AppData.ProgramIdList.Add(data(2))
    End Sub

    Private Sub ShowArrayItems(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.ProgramIdList.Count > 0 Then
                ' The joined labels are displayed, and ProgramIdList keeps each entry value at the
                ' matching index.
                GetChannelSelector().Items.AddRange(AppData.ChannelIdList.ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Parses the same way as FetchArrayItems but against another address; its rows are stored in
    ''' the cookie lists.
    ''' </summary>
    Private Sub FetchArrayEntries(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim url As String = StringTable.aug(-352528754)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then
            Dim json As JArray
            Try
                json = JArray.Parse(html)
            Catch ex As Exception
                Return
            End Try
            Dim groups As JToken = json(0)
            For Each group As JToken In groups(StringTable.aug(-352528725))
                For Each entry As JToken In group(StringTable.aug(-352528313))
                    Dim groupName As String = group.Value(Of String)(StringTable.aug(-352572656))
                    Dim entryName As String = entry.Value(Of String)(StringTable.aug(-352572656))
                    Dim entryValue As String = entry.Value(Of String)(StringTable.aug(-352528738))

                    sender.ReportProgress(0, New String() {groupName, entryName, entryValue})
                Next
            Next
        End If
    End Sub

    Private Sub CollectArrayEntries(sender As Object, e As ProgressChangedEventArgs)
        Dim data As String() = DirectCast(e.UserState, String())
        ' Labels are joined with the same separator as in CollectArrayItems, and the entry value
        ' goes to CookieValues at the same index.
        Dim id = String.Join(StringTable.aug(-352568273), New String() {data(0), data(1)})
        AppData.CookieNames.Add(id)
        AppData.CookieValues.Add(data(2))
    End Sub

    Private Sub ShowArrayEntries(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.CookieValues.Count > 0 Then
                GetChannelSelector().Items.AddRange(AppData.CookieNames.ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Items with a missing name or link are skipped, so every reported tuple has both parts set.
    ''' </summary>
    Private Sub FetchLinkTuples(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim url As String = StringTable.aug(-352530144)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then
            Dim json As JToken = JToken.Parse(html)
            If json IsNot Nothing Then
                ' SelectToken returns Nothing when the path is absent, which leaves the list empty
                ' instead of throwing.
                Dim items As JToken = json.SelectToken(StringTable.aug(-352530071))
                If items IsNot Nothing Then
                    For Each item As JToken In items
                        Dim name As String = item.Value(Of String)(StringTable.aug(-352530043))
                        If name IsNot Nothing Then
                            Dim link As String = item.Value(Of String)(StringTable.aug(-352529936))
                            If link IsNot Nothing Then
                                Dim pair As New Tuple(Of String, String)(name, link)
                                sender.ReportProgress(0, pair)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub CollectLinkTuples(sender As Object, e As ProgressChangedEventArgs)
        Dim pair = DirectCast(e.UserState, Tuple(Of String, String))
        ' The whole pair is stored as one tuple, so the name and link cannot drift apart.
        AppData.LocalizedPairs.Add(pair)
    End Sub

    Private Sub ShowSortedLinkTuples(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.LocalizedPairs.Count > 0 Then
                ' The sort reorders AppData.LocalizedPairs in place before listing, so a selector
                ' index still finds its pair. Tuples compare by Item1 first and use Item2 only to
                ' break ties.
                AppData.LocalizedPairs.Sort()
                GetChannelSelector().Items.AddRange(AppData.LocalizedPairs.Select(Function(p) p.Item1).ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Unlike FetchLinkTuples, this handler does not skip items whose name or link is missing.
    ''' </summary>
    Private Sub FetchAbsoluteLinkTuples(sender As DownloadWorker, e As DoWorkEventArgs)
        Dim url As String = StringTable.aug(-352529921)
        Dim html As String = Functions.GetHTML(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If Not String.IsNullOrEmpty(html) Then
            Dim items As JToken = JToken.Parse(html).SelectToken(StringTable.aug(-352530395))
            If items IsNot Nothing Then
                For Each item As JToken In items
                    Dim name As String = item.Value(Of String)(StringTable.aug(-352530410))
                    Dim link As String = item.Value(Of String)(StringTable.aug(-352530430))
                    ' VB's & treats Nothing as an empty string, so a missing link resolves to just
                    ' the suffix. A relative link is resolved against the fixed base by standard
                    ' URI rules, while an absolute link replaces the base entirely.
                    link = New Uri(New Uri(StringTable.aug(-352530424)), link & StringTable.aug(-352530324)).ToString()
                    Dim pair As New Tuple(Of String, String)(name, link)
                    sender.ReportProgress(0, pair)
                Next
            End If
        End If
    End Sub

    Private Sub CollectAbsoluteLinkTuples(sender As Object, e As ProgressChangedEventArgs)
        Dim pair = DirectCast(e.UserState, Tuple(Of String, String))
        AppData.FallbackPairs.Add(pair)
    End Sub

    Private Sub ShowAbsoluteLinkTuples(sender As DownloadWorker, e As RunWorkerCompletedEventArgs)
        If AppData.SelectedChannelIndex = sender.GetChannelNumber() Then
            GetChannelSelector().Items.Clear()
            If AppData.FallbackPairs.Count > 0 Then
                ' The pairs are not sorted, so the drop-down follows the order of the response.
                GetChannelSelector().Items.AddRange(AppData.FallbackPairs.Select(Function(p) p.Item1).ToArray())
                GetChannelSelector().Enabled = True
            Else
                GetChannelSelector().Items.Add(StringTable.aug(-352526658))
            End If
            GetChannelSelector().SelectedIndex = 0
        End If
    End Sub
End Class
