Imports System.Windows.Forms.Layout
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Behälter für die Sendungen einer Übersicht.
''' </summary>
Partial Public NotInheritable Class ProgramGuidePanel
    Inherits Panel

    ''' <summary>
    ''' Owning channel button. Its source selects the request format, and its settings drive
    ''' recording in ProgramButton.
    ''' </summary>
    Private _channelButton As Captvty.ChannelButton
    ''' <summary>
    ''' Position of this panel's channel within the button's ';'-separated lists.
    ''' </summary>
    Private _parentChannelIndex As Integer
    Private _channelId As Integer
    ''' <summary>
    ''' Pending day offset for OnPaint to load, where -2 means nothing is pending. Its default of 0
    ''' makes the first paint load the current day.
    ''' </summary>
    Private _paintTag As Integer

    ''' <summary>
    ''' The channel id is the entry at channelIndex of a ';'-separated list: "12;34;56" with index 1
    ''' gives 34. A non-numeric entry makes CInt throw.
    ''' </summary>
    Public Sub New(channelButton As Captvty.ChannelButton, channelIndex As Integer)
        _channelButton = channelButton
        _parentChannelIndex = channelIndex

        'initialize the rest

        _channelId = CInt(_channelButton.ChannelIdList().Split(";"c)(_parentChannelIndex))

        [Dock] = DockStyle.Fill
        [Margin] = New Padding(0, 10, 0, 0)
    End Sub

    Public Function GetChannelButton() As Captvty.ChannelButton
        Return _channelButton
    End Function

    Public Sub SetChannelButton(value As Captvty.ChannelButton)
        _channelButton = value
    End Sub

    Public Function GetChannelIndex() As Integer
        Return _parentChannelIndex
    End Function

    Public Sub SetChannelIndex(value As Integer)
        _parentChannelIndex = value
    End Sub

    Public Function GetChannelId() As Integer
        Return _channelId
    End Function

    Public Sub LoadPrograms(dayOffset As Integer)
        Controls.Clear()

        'add header

        With Controls

            'add label

            Dim head As New Label() With {.[Margin] = New Padding(0), .Padding = New Padding(0, 0, 30, 0), .[Dock] = DockStyle.Top, .TextAlign = ContentAlignment.TopCenter}
            head.Size = New Size(head.Width, 50)
            head.Text = StringTable.GetString(-352574445)
            ' The header becomes Controls(0), which RequestCallback relabels with a message when
            ' loading fails.
            .Add(head)
        End With

        'request the broadcasts of the day

        Dim req As HttpWebRequest = Nothing

        Select Case _channelButton.GetSource()
            Case GuideSource.Primary
                ' Local midnight of the target day is counted as seconds since 1970 without zone
                ' conversion, and the window spans 86400 s. A midnight at 172800 requests 172800
                ' to 259200.
                Dim ts = CInt((Now.AddDays(dayOffset).[Date] - New DateTime(1970, 1, 1)).TotalSeconds)
                req = DirectCast(HttpWebRequest.Create(String.Format(StringTable.GetString(-352574452), ts, ts + 86400, _channelId)), HttpWebRequest)
                Exit Select
            Case GuideSource.Secondary
                req = DirectCast(HttpWebRequest.Create(String.Format(StringTable.GetString(-352574312), Now.AddDays(dayOffset).[Date], _channelButton.IdString())), HttpWebRequest)
                Exit Select
        End Select

        req.UserAgent = StringTable.GetString(-352568488)
        req.CachePolicy = New Cache.HttpRequestCachePolicy(Cache.HttpRequestCacheLevel.BypassCache)
        req.KeepAlive = False
        req.Timeout = 15000

        ' The response is handled in a callback off the UI thread, so RequestCallback marshals
        ' every control change through Invoke.
        req.BeginGetResponse(AddressOf RequestCallback, req)
    End Sub

    Private Sub RequestCallback(ByVal res As IAsyncResult)

        Dim req As HttpWebRequest = DirectCast(res.AsyncState, HttpWebRequest)
        Dim data As JArray = Nothing

        Dim html As String

        Try
            Using response As WebResponse = req.EndGetResponse(res), reader As New IO.StreamReader(response.GetResponseStream())
                html = reader.ReadToEnd()
            End Using

            Select Case _channelButton.GetSource()
                Case GuideSource.Primary
                    ' Primary answers nest the program array under a key, then the first element,
                    ' then a second key.
                    data = JsonConvert.DeserializeObject(html)(StringTable.GetString(-352573643))(0)(StringTable.GetString(-352573664))
                    Exit Select
                Case GuideSource.Secondary
                    data = JsonConvert.DeserializeObject(html)
                    Exit Select
            End Select

        Catch
            'an exception has been thrown => the request failed!
            If IsHandleCreated Then
                ' On a failed request or parse, the header shows the two message strings and no
                ' list is built.
                Invoke(New SimpleCallback(Sub() Controls(0).Text = StringTable.GetString(-352573649) & Environment.NewLine & StringTable.GetString(-352573686)))
            End If
            Return
        End Try

        Try
            'create a button for each broadcast
            Dim panel = New ProgramListPanel()
            Dim current As ProgramButton = Nothing

            ' Buttons are built here but added to this panel only through Invoke. When several
            ' entries are on air, the last one becomes current.
            For Each element As JObject In data
                Dim bro = New ProgramButton(element, Me)

                If bro.IsOnAir() Then current = bro
                panel.Controls.Add(bro)
            Next

            Invoke(New SimpleCallback(Sub() Controls.Clear()))
            Invoke(New SimpleCallback(Sub() Controls.Add(panel)))
            Invoke(New SimpleCallback(Sub() panel.Visible = True))

            ' Scrolls so the on-air entry sits at the top, 1 px above its location.
            If current IsNot Nothing Then Invoke(New SimpleCallback(Sub() panel.AutoScrollPosition = Point.Add(current.Location, New Size(0, -1))))

            Invoke(New SimpleCallback(Sub() PerformLayout()))
        Catch When IsHandleCreated
            ' Errors while building or adding the list relabel Controls(0) when a handle exists;
            ' otherwise they are ignored.
            Invoke(New SimpleCallback(Sub() Controls(0).Text = StringTable.GetString(-352573579)))
        Catch
        End Try
    End Sub

    Public Function TakePendingIndex() As Integer
        ' Get and reset paint tag
        Dim id = _paintTag

        ' Reset to -2 so later paints don't reload.
        _paintTag = -2
        Return id
    End Function

    Public Sub RequestRedraw(value As Integer)
        ' Requesting the offset that is already pending does nothing. Once OnPaint has consumed
        ' it, the same offset reloads again.
        If _paintTag = value Then
            Return
        End If

        _paintTag = value
        ' Refresh paints synchronously, so OnPaint consumes the tag and calls LoadPrograms before
        ' this returns; RequestRedraw(1) loads the next day.
        Refresh()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim index = TakePendingIndex()
        ' Any offset above -2 loads, including -1 for the previous day.
        If index > -2 Then
            LoadPrograms(index)
        End If
    End Sub
End Class
