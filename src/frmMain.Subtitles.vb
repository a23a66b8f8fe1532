' Loads the choices shown in the details view's cmbComponents combo for the selected show: season
' or component lists from a JSON API, subtitle entries from an XML file or scraped HTML pages, and
' quality options from a two-step JSON request. Each source uses the same three BackgroundWorker
' handlers. DoWork downloads and parses the data, then sends each entry through ReportProgress.
' ProgressChanged appends that entry to parallel form lists. RunWorkerCompleted fills the combo,
' but only if the worker's CurrTVshowID still equals idTVshow.
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' The subtitle file worker calls this delegate through Invoke when its XML read fails, so the
    ''' error message box is shown on the form's thread rather than the worker's.
    ''' </summary>
    Protected Friend showMessageBox As ShowMessageBoxDelegate

    ''' <summary>
    ''' Opens the details panel for the clicked tile and starts an episode worker. The worker is
    ''' tagged with the tile's TVshowID, so completion handlers can compare it with idTVshow and
    ''' ignore results for a show the user has already left.
    ''' </summary>
    Private Sub TVshowTile_Click(ByVal sender As Object, ByVal e As EventArgs)
        tvDetails.SetLoading(True)
        ' The episode text and link lists are cleared before the worker starts, so its reports do
        ' not append to entries from the previous show.
        tvshow_episodes_text.Clear()
        tvshow_episodes_link.Clear()
        Dim bgw As New BackgroundWorker With {.WorkerReportsProgress = True, .CurrTVshowID = CType(sender, TVshowTile).TVshowID}
        AddHandler bgw.DoWork, AddressOf bgwEpisodes_DoWork
        AddHandler bgw.ProgressChanged, AddressOf bgwEpisodes_ProgressChanged
        AddHandler bgw.RunWorkerCompleted, AddressOf bgwEpisodes_RunWorkerCompleted
        pnlTVshows.Visible = False
        pnlDetails.Visible = True
        btnBack.Focus()
        ' All three handlers are attached before RunWorkerAsync, so every progress report and the
        ' completion already have a listener.
        bgw.RunWorkerAsync()
        ' The combo stays disabled while loading; each completion handler decides whether to
        ' enable it again.
        cmbComponents.Enabled = False
    End Sub

#Region "Components and Parts for Details Tab (TVshow,Season,Episode)"

    ''' <summary>
    ''' Downloads a JSON array of shows. It reports one {name, id} pair per season, or one pair for
    ''' the show itself when seasons_count is 0. For example, a show whose "seasons" object holds
    ''' three properties produces three reports and no report for the show.
    ''' </summary>
    Private Sub bgwComponents_tv_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim strResult As String

        strResult = Utility.downloadString("http://api.tvguide.example/tvshow/", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        ' An empty download ends the worker with nothing reported, so the completion handler takes
        ' its empty branch.
        If String.IsNullOrEmpty(strResult) Then Exit Sub

        Dim jArray As JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(strResult)
        Dim jValue, jName As String
        Dim jTVShow As JObject
        Dim jSeason As JProperty
        For Each jTVShow In jArray
            jValue = jTVShow.Item("id").ToString ' gets the value of "id" property
            jName = CStr(jTVShow.Item("name")) ' gets the value of "name" property

            ' report the progress with the item and store the jValue and jName in an array
            If jTVShow.Value(Of Integer)("seasons_count") > 0 Then
                ' Each season is a JProperty, and Children.First is its value object, from which
                ' id and name are read. The show's own id and name read above are overwritten here
                ' and are reported only when there are no seasons.
                For Each jSeason In jTVShow.Item("seasons")
                    ' Extracts some data to add it in the list
                    jValue = jSeason.Children.First.SelectToken("id").ToString
                    jName = jSeason.Children.First.SelectToken("name").ToString
                    sender.ReportProgress(0, New String() {jName, jValue})
                Next
            Else
                sender.ReportProgress(0, New String() {jName, jValue})
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends at the same position in both lists, so component_name(i) and component_index(i)
    ''' describe the same entry.
    ''' </summary>
    Private Sub bgwComponents_tv_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim movieInfo As String() = CType(e.UserState, String())
        component_name.Add(movieInfo(0))
        component_index.Add(movieInfo(1))
    End Sub

    Private Sub bgwComponents_tv_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Stale-result guard: if the user opened another show meanwhile, idTVshow no longer
        ' matches the tag set at click time, and the combo is left untouched.
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.Clear()
        If component_index.Count > 0 Then
            ' The placeholder goes to position 0 of both lists together, so combo index i still
            ' maps to component_index(i). For example, two seasons give three items, and index 2
            ' is the second season with its id.
            component_name.Insert(0, frmMain.str_component_none)
            component_index.Insert(0, 0)
            cmbComponents.Items.AddRange(component_name.ToArray)
            cmbComponents.SelectedIndex = 0
            cmbComponents.Enabled = True
        Else
            cmbComponents.Items.Add(frmMain.str_component_empty) ' adds the fake component
            cmbComponents.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Parses and reports the same way as the tv worker, except that reading stops at the first
    ''' show whose id converts to 999. Shows before that one are still reported.
    ''' </summary>
    Private Sub bgwComponents_s_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim strResult As String

        strResult = Utility.downloadString("http://api.tvguide.example/tvshow/", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        Dim jArray As JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(strResult)
        Dim jValue, jName As String
        Dim jTVShow As JObject
        Dim jSeason As JProperty
        For Each jTVShow In jArray
            jValue = jTVShow.Item("id").ToString ' gets the value of "id" property
            ' Exit Sub leaves both loops at once, so no later show in the array is read.
            If CDbl(jValue) = 999 Then Exit Sub
            jName = CStr(jTVShow.Item("name")) ' gets the value of "name" property

            ' report the progress with the item and store the jValue and jName in an array
            If jTVShow.Value(Of Integer)("seasons_count") > 0 Then
                For Each jSeason In jTVShow.Item("seasons")
                    ' Extracts some data to add it in the list
                    jValue = jSeason.Children.First.SelectToken("id").ToString
                    jName = jSeason.Children.First.SelectToken("name").ToString
                    sender.ReportProgress(0, New String() {jName, jValue})
                Next
            Else
                sender.ReportProgress(0, New String() {jName, jValue})
            End If
        Next
    End Sub

    Private Sub bgwComponents_s_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim movieInfo As String() = CType(e.UserState, String())
        component_name.Add(movieInfo(0))
        component_index.Add(movieInfo(1))
    End Sub

    ''' <summary>
    ''' Fills the combo like the tv handler, but it ends disabled: the combo is enabled only around
    ''' setting SelectedIndex and then disabled again.
    ''' </summary>
    Private Sub bgwComponents_s_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.Clear()
        If component_index.Count > 0 Then
            component_name.Insert(0, frmMain.str_component_none)
            component_index.Insert(0, 0)
            cmbComponents.Items.AddRange(component_name.ToArray)
            cmbComponents.Enabled = True
            cmbComponents.SelectedIndex = 0
            cmbComponents.Enabled = False
        Else
            ' A single item is added so that SelectedIndex = 0 has something to select.
            cmbComponents.Items.Add("") ' adds the fake component
            cmbComponents.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Same logic as the _s worker, including the stop at id 999. Only the handlers attached to it
    ''' differ.
    ''' </summary>
    Private Sub bgwComponents_e_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim strResult As String

        strResult = Utility.downloadString("http://api.tvguide.example/tvshow/", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        Dim jArray As JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(strResult)
        Dim jValue, jName As String
        Dim jTVShow As JObject
        Dim jSeason As JProperty
        For Each jTVShow In jArray
            jValue = jTVShow.Item("id").ToString ' gets the value of "id" property
            If CDbl(jValue) = 999 Then Exit Sub
            jName = CStr(jTVShow.Item("name")) ' gets the value of "name" property

            ' report the progress with the item and store the jValue and jName in an array
            If jTVShow.Value(Of Integer)("seasons_count") > 0 Then
                For Each jSeason In jTVShow.Item("seasons")
                    ' Extracts some data to add it in the list
                    jValue = jSeason.Children.First.SelectToken("id").ToString
                    jName = jSeason.Children.First.SelectToken("name").ToString
                    sender.ReportProgress(0, New String() {jName, jValue})
                Next
            Else
                sender.ReportProgress(0, New String() {jName, jValue})
            End If
        Next
    End Sub

    Private Sub bgwComponents_e_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim movieInfo As String() = CType(e.UserState, String())
        component_name.Add(movieInfo(0))
        component_index.Add(movieInfo(1))
    End Sub

    ''' <summary>
    ''' Fills the combo as the _s completion does: placeholder first, first item selected, combo
    ''' left disabled.
    ''' </summary>
    Private Sub bgwComponents_e_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.Clear()
        If component_index.Count > 0 Then
            component_name.Insert(0, frmMain.str_component_none)
            component_index.Insert(0, 0)
            cmbComponents.Items.AddRange(component_name.ToArray)
            cmbComponents.Enabled = True
            cmbComponents.SelectedIndex = 0
            cmbComponents.Enabled = False
        Else
            cmbComponents.Items.Add("") ' adds the fake component
            cmbComponents.SelectedIndex = 0
        End If
    End Sub

#Region "Movie"

    ''' <summary>
    ''' Same parse and 999 stop as the _s worker, filling the shared component lists.
    ''' </summary>
    Private Sub bgwComponents_m_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim strResult As String

        strResult = Utility.downloadString("http://api.tvguide.example/tvshow/", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        Dim jArray As JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(strResult)
        Dim jValue, jName As String
        Dim jTVShow As JObject
        Dim jSeason As JProperty
        For Each jTVShow In jArray
            jValue = jTVShow.Item("id").ToString ' gets the value of "id" property
            If CDbl(jValue) = 999 Then Exit Sub
            jName = CStr(jTVShow.Item("name")) ' gets the value of "name" property

            ' report the progress with the item and store the jValue and jName in an array
            If jTVShow.Value(Of Integer)("seasons_count") > 0 Then
                For Each jSeason In jTVShow.Item("seasons")
                    ' Extracts some data to add it in the list
                    jValue = jSeason.Children.First.SelectToken("id").ToString
                    jName = jSeason.Children.First.SelectToken("name").ToString
                    sender.ReportProgress(0, New String() {jName, jValue})
                Next
            Else
                sender.ReportProgress(0, New String() {jName, jValue})
            End If
        Next
    End Sub

    Private Sub bgwComponents_m_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim movieInfo As String() = CType(e.UserState, String())
        component_name.Add(movieInfo(0))
        component_index.Add(movieInfo(1))
    End Sub

    ''' <summary>
    ''' Fills the combo as the _s completion does and leaves it disabled.
    ''' </summary>
    Private Sub bgwComponents_m_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.Clear()
        If component_index.Count > 0 Then

            component_name.Insert(0, frmMain.str_component_none)
            component_index.Insert(0, 0)

            cmbComponents.Items.AddRange(component_name.ToArray)
            cmbComponents.Enabled = True
            cmbComponents.SelectedIndex = 0
            cmbComponents.Enabled = False
        Else
            cmbComponents.Items.Add("")
            cmbComponents.SelectedIndex = 0
        End If

    End Sub

#End Region
#End Region

#Region "Subtitles"
    ''' <summary>
    ''' Reads the subtitles XML file and reports one entry per link inside each translation. The
    ''' path is copied onto the worker first. The lists are then cleared through Invoke, which waits
    ''' for the UI thread, so the clearing finishes before the first report arrives.
    ''' </summary>
    Private Sub bgwSubtitles_File_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        sender.subFile = subtitles_file_path
        Invoke(New MethodInvoker(Sub()
                                     subtitles_file_text.Clear()
                                     subtitles_file_rating.Clear()
                                 End Sub))

        Dim subDwn As Integer
        Dim subLang, subText As String
        Dim navigator As Xml.XPath.XPathNavigator
        Dim iter, nodeIter1, nodeIter As Xml.XPath.XPathNodeIterator
        Dim xmlDoc As Xml.XPath.XPathDocument
        Dim chars As Char()

        Try
            ' XML
            xmlDoc = New Xml.XPath.XPathDocument(sender.subFile & "")
            navigator = xmlDoc.CreateNavigator
            iter = navigator.Select(".//translation")
            While iter.MoveNext
                nodeIter1 = iter.Current.Select(".//language")
                nodeIter1.MoveNext()
                ' Lowercases the language and upper-cases its first character, so "ENGLISH"
                ' becomes "English". An empty language value has no chars(0), which throws and
                ' ends in the Catch.
                chars = nodeIter1.Current.Value.ToLower.ToCharArray
                chars(0) = Char.ToUpper(chars(0))
                subLang = New String(chars)

                nodeIter1 = iter.Current.Select(".//links/link")
                While nodeIter1.MoveNext
                    nodeIter = nodeIter1.Current.Select(".//language")
                    nodeIter.MoveNext()
                    ' The link's language is also trimmed before it is capitalized, then joined to
                    ' the translation's language as "Translation - Link", for example "English -
                    ' Italian".
                    chars = nodeIter.Current.Value.ToLower.Trim.ToCharArray
                    chars(0) = Char.ToUpper(chars(0))
                    subText = subLang & " - " & New String(chars)

                    nodeIter = nodeIter1.Current.Select(".//rating")
                    nodeIter.MoveNext()
                    ' CInt throws on a non-numeric rating, which also ends the whole read in the
                    ' Catch.
                    subDwn = CInt(nodeIter.Current.Value)

                    sender.ReportProgress(0, New Object() {subText, subDwn})
                End While
            End While
        Catch ex As Exception
            ' Any failure stops the read, and entries already reported stay in the lists. The
            ' message is shown on the form's thread through the delegate.
            Invoke(showMessageBox, "Error occoured while reading cache=" & CStr(idTVshow) & ".cp", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' UserState here is an Object array indexed late-bound. The text and rating lists stay at
    ''' matching positions.
    ''' </summary>
    Private Sub bgwSubtitles_File_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        subtitles_file_text.Add(e.UserState(0))
        subtitles_file_rating.Add(e.UserState(1))
    End Sub

    ''' <summary>
    ''' Appends the file's texts after whatever the combo already holds, then removes the item at
    ''' position 1. If the combo held exactly one item, this removes the first appended text. Fewer
    ''' than two items in total makes RemoveAt throw.
    ''' </summary>
    Private Sub bgwSubtitles_File_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.AddRange(subtitles_file_text.ToArray)
        cmbComponents.Items.RemoveAt(1)
        cmbComponents.Enabled = True
    End Sub

    ''' <summary>
    ''' Downloads one page, takes group 1 of a pattern match as a link, and prefixes the link when
    ''' it lacks the expected start. It then downloads that link decoded as UTF-8 and reports a
    ''' single key/value pair. If either download comes back empty, the worker ends with nothing
    ''' reported.
    ''' </summary>
    Private Sub bgwSubtitles_WSO_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim tmp_html, tmp_link As String

        tmp_html = Utility.downloadString("", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(tmp_html) Then Exit Sub

        ' When the pattern does not match, Regex.Match still returns a Match whose group values
        ' are empty strings, so this line does not throw.
        tmp_link = Regex.Match(tmp_html, "", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
        If Not tmp_link.StartsWith("") Then
            tmp_link = "" & tmp_link
        End If

        tmp_html = Utility.downloadString(tmp_link, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Text.Encoding.UTF8, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(tmp_html) Then Exit Sub

        sender.ReportProgress(0, New String() {"", ""})
    End Sub

    Private Sub bgwSubtitles_WSO_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim value As String() = CType(e.UserState, String())
        ' The first element is the key, and the completion handler later shows the keys in the
        ' combo.
        subtitles_text.Add(value(0), value(1))
    End Sub

    ''' <summary>
    ''' Replaces the combo's items with the keys and selects the first, leaving the combo disabled.
    ''' With no entries, the empty-component text is shown instead.
    ''' </summary>
    Private Sub bgwSubtitles_WSO_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.Clear()
        If subtitles_text.Count > 0 Then
            cmbComponents.Items.AddRange(subtitles_text.Keys.ToArray())
            cmbComponents.SelectedIndex = 0
            cmbComponents.Enabled = False
        Else
            cmbComponents.Items.Add(frmMain.str_component_empty)
            cmbComponents.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Downloads a listing page and reports each match of the link pattern as a whole Match object,
    ''' leaving extraction to the progress handler. Group 1 is the href, and group 2 is the content
    ''' inside the subsel div.
    ''' </summary>
    Private Sub bgwSubtitles_Addic7_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim tmp_name As String = "http://www.tvguide.example/addic7ed.php"

        Dim prova As Text.RegularExpressions.MatchCollection

        Dim tmp_html As String

        Dim tmp_match As Text.RegularExpressions.Match

        Dim tv_cookie As Net.CookieContainer = Nothing
        Dim tv_error As String = Nothing

        ' Download the first html page that contains all the links for each subtitle page
        tmp_html = Utility.downloadString(tmp_name, tv_cookie, Nothing, Nothing, Nothing, tv_error, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(tmp_html) Then Exit Sub

        ' Takes the box with each link
        prova = Regex.Matches(tmp_html, "<a href=""(.*?)"">[\n\s]*?<div class=""subsel"">(.*?)<div style=""clear:both;"">", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        For Each tmp_match In prova

            sender.ReportProgress(0, tmp_match)

        Next
    End Sub

    ''' <summary>
    ''' The text is HTML-decoded, so "&amp;amp;" becomes "&amp;". The link is made to start with
    ''' "/", so "sub/12" becomes "/sub/12". Text and link are added at the same position.
    ''' </summary>
    Private Sub bgwSubtitles_Addic7_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim matchh As Match = CType(e.UserState, Match)
        subtitles_addic7ed_text.Add(Net.WebUtility.HtmlDecode(matchh.Groups(2).Value))
        subtitles_addic7ed_link.Add(If(matchh.Groups(1).Value.StartsWith("/"), matchh.Groups(1).Value, "/" & matchh.Groups(1).Value))
    End Sub

    ''' <summary>
    ''' Appends to the combo without clearing it first, then enables it.
    ''' </summary>
    Private Sub bgwSubtitles_Addic7_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        ' The first text entry is dropped before appending; an empty list has none to drop.
        If subtitles_addic7ed_text.Count > 0 Then subtitles_addic7ed_text.RemoveAt(0)
        ' Only the text list loses its first entry, so text i appended here pairs with
        ' subtitles_addic7ed_link(i + 1).
        cmbComponents.Items.AddRange(subtitles_addic7ed_text.ToArray)
        cmbComponents.Enabled = True
    End Sub

    ''' <summary>
    ''' Downloads the page, cuts out the matching div block, and reports every list item inside it
    ''' except the first.
    ''' </summary>
    Private Sub bgwSubtitles_SubPerle_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim tmp_name As String = Subtitles_Perle_prefix_link & ""

        Dim prova As Text.RegularExpressions.MatchCollection

        Dim tmp_html As String

        Dim tmp_match As Text.RegularExpressions.Match

        Dim tv_cookie As Net.CookieContainer = Nothing
        Dim tv_error As String = Nothing

        ' Download the first html page that contains all the links for each subtitle page
        tmp_html = Utility.downloadString(tmp_name, tv_cookie, Nothing, Nothing, Nothing, tv_error, True, Nothing, Nothing, Nothing, False, 60000, False, False, Nothing, Nothing)
        If String.IsNullOrEmpty(tmp_html) Then Exit Sub

        ' Takes the box with each link
        tmp_html = Regex.Match(tmp_html, "<div style=""width:553px;height:accorpate330px;text-align:left"">(.*?)</div>", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(0).Value
        ' Groups(0) above is the whole match, so the block keeps its div tags. The li pattern runs
        ' only inside that block, and an unmatched block yields an empty string and no items.
        prova = Regex.Matches(tmp_html, "<li>(.*?)</li>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        For Each tmp_match In prova

            ' The first Match is skipped by a reference comparison with prova(0). Every later item
            ' is reported.
            If tmp_match Is prova(0) Then ' a qt pare la ripetizione della prima ( attenzione alle dei sottotitoli

            Else
                sender.ReportProgress(0, tmp_match)
            End If

        Next

    End Sub

    ''' <summary>
    ''' The display text is the item lowercased with its first character upper-cased, so "ITALIANO"
    ''' becomes "Italiano". The link list stores the raw group text unchanged. An empty item has no
    ''' txt(0) and throws.
    ''' </summary>
    Private Sub bgwSubtitles_SubPerle_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim txt As Char()
        Dim mat As Match = CType(e.UserState, Match)
        txt = mat.Groups(1).Value.ToLower().ToCharArray
        txt(0) = Char.ToUpper(txt(0))
        subtitles_perle_text.Add(New String(txt))
        subtitles_perle_link.Add(mat.Groups(1).Value)
    End Sub

    ''' <summary>
    ''' Appends the texts after the combo's existing items without clearing, then enables it.
    ''' </summary>
    Private Sub bgwSubtitles_SubPerle_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.AddRange(subtitles_perle_text.ToArray)
        cmbComponents.Enabled = True
    End Sub
#End Region

#Region "Quality"

    ''' <summary>
    ''' Works in two steps. The first JSON response yields a token stored in qualities_token, and
    ''' the second URL is built from that token. Each entry of the second response is then reported
    ''' as {id, text}. An empty response at either step ends the worker with nothing reported.
    ''' </summary>
    Private Sub bgwQuality_WSO_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim jResult As JObject
        Dim strResult As String
        Dim jQuality As JObject
        ' The returned data is put in JSON format
        strResult = Utility.downloadString("http://api.tvguide.example/tvshow/", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        If String.IsNullOrEmpty(strResult) Then Exit Sub

        jResult = Newtonsoft.Json.JsonConvert.DeserializeObject(strResult)
        ' qualities_token is a form field, so the token stays available after this worker ends.
        qualities_token = CStr(jResult.Item("").Item(""))

        strResult = Utility.downloadString("http://api.tvguide.example/tvshow/" & qualities_token & "", Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        If String.IsNullOrEmpty(strResult) Then Exit Sub

        jResult = Newtonsoft.Json.JsonConvert.DeserializeObject(strResult)
        For Each jQuality In jResult.Item("")
            sender.ReportProgress(0, New String() {jQuality.Item("id").ToString, jQuality.Item("").ToString})
        Next
    End Sub

    ''' <summary>
    ''' qualities_value and qualities_text are filled at the same position, pairing each id with its
    ''' display text.
    ''' </summary>
    Private Sub bgwQuality_WSO_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim value As String() = CType(e.UserState, String())
        qualities_value.Add(value(0))
        qualities_text.Add(value(1))
    End Sub

    ''' <summary>
    ''' No placeholder is inserted here, so combo index i maps directly to qualities_value(i). For
    ''' example, selecting index 1 means the second reported id.
    ''' </summary>
    Private Sub bgwQuality_WSO_RunWorkerCompleted(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If idTVshow <> sender.CurrTVshowID Then Exit Sub
        cmbComponents.Items.Clear()
        If qualities_value.Count > 0 Then
            cmbComponents.Items.AddRange(qualities_text.ToArray)
            cmbComponents.SelectedIndex = 0
            cmbComponents.Enabled = True
        Else
            cmbComponents.Items.Add(frmMain.str_component_empty)
            cmbComponents.SelectedIndex = 0
        End If
    End Sub

#End Region

End Class
