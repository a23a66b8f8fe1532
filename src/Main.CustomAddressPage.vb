''' <summary>
''' The custom-address page: an address looked up through the stream providers, a stream address
''' taken as it is, an RTMP address handed to the RTMP panel.
''' </summary>
Partial Public Class Main

    ''' <summary>
    ''' Lists the streams the providers find for the typed page address, or "scheme:" search.
    ''' </summary>
    Private Sub customHttpUrlOkButton_Click(sender As Object, e As EventArgs) Handles customHttpUrlOkButton.Click
        Dim text As String = customUrlComboBox.Text.Trim()
        If text = String.Empty Then Return
        If Not customUrlComboBox.Items.Contains(text) Then customUrlComboBox.Items.Insert(0, text)
        Dim address As Uri = Nothing
        If Uri.TryCreate(text, UriKind.Absolute, address) AndAlso address.Scheme.StartsWith("rtm", StringComparison.OrdinalIgnoreCase) Then
            rtmpUrlConfigurator.LoadUrl(text)
            lblCustomUrlStatus.Text = "The RTMP panel below holds this address."
            Return
        End If
        UseWaitCursor = True
        Dim found As List(Of StreamProviderSelector.FoundFileCommandLine)
        Try
            If address IsNot Nothing AndAlso (address.Scheme = Uri.UriSchemeHttp OrElse address.Scheme = Uri.UriSchemeHttps) Then
                found = StreamProviderSelector.FindStreams(address, StreamProviderSelector.Providers.ElementAtOrDefault(customProvidersComboBox.SelectedIndex))
            Else
                found = StreamProviderSelector.Search(text)
            End If
        Finally
            UseWaitCursor = False
        End Try
        ShowFoundStreams(found)
    End Sub

    ''' <summary>
    ''' Takes the typed address as a stream: an HLS playlist or an HDS manifest is read by the
    ''' program, any other stream by the stream dump tool, or by the converter when the av format
    ''' box is ticked.
    ''' </summary>
    Private Sub customUrlMsdlOkButton_Click(sender As Object, e As EventArgs) Handles customUrlMsdlOkButton.Click
        Dim text As String = customUrlComboBox.Text.Trim()
        If text = String.Empty Then Return
        Dim name As String = IO.Path.GetFileNameWithoutExtension(text.Split("?"c)(0))
        Dim path As String = text.Split("?"c)(0).ToLowerInvariant()
        Dim found As StreamProviderSelector.FoundFileCommandLine
        If path.EndsWith(".m3u8") Then
            found = New StreamProviderSelector.FoundFileCommandLine(text, name, ".ts", DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, text, Nothing, False, Nothing, Nothing)
        ElseIf path.EndsWith(".f4m") Then
            found = New StreamProviderSelector.FoundFileCommandLine(text, name, ".flv", DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming, text, Nothing, False, Nothing, Nothing)
        ElseIf avFormatCheckBox.Checked Then
            found = New StreamProviderSelector.FoundFileCommandLine(text, name, ".ts", New ProcessStartInfo(AppConfig.StoreFolderPath3, """" & text & """"), text, Nothing, Nothing)
        Else
            found = New StreamProviderSelector.FoundFileCommandLine(text, name, ".ts", New ProcessStartInfo(AppConfig.StoreFolderPath1, "-url """ & text & """"), text, Nothing, Nothing)
        End If
        ShowFoundStreams(New List(Of StreamProviderSelector.FoundFileCommandLine) From {found})
    End Sub

    Private Sub ShowFoundStreams(found As List(Of StreamProviderSelector.FoundFileCommandLine))
        foundLinksPanel.Controls.Clear()
        For Each stream As StreamProviderSelector.FoundFileCommandLine In found
            foundLinksPanel.AddFoundFileRow(stream)
        Next
        lblCustomUrlStatus.Text = If(found.Count = 0, "No stream found at this address.", found.Count & " stream(s) found.")
    End Sub

End Class
