''' <summary>
''' Lists found files as rows of an editable name box, an extension label and a download button, and
''' starts a download when a button is clicked. AddFoundFileRow puts the three controls in columns 0
''' to 2 of a new row and stores the command line in the button's Tag. StartDownload finds the row's
''' name box and label again from the button's cell, so the two methods share that column layout.
''' External kinds run as a process whose standard error is read asynchronously, while the two
''' streaming kinds get a downloads list item that is handed a downloader.
''' </summary>
Public NotInheritable Class DownloadPanel
    Inherits TableLayoutPanel

    Public Sub New()
    End Sub

    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        ' Reserves a right-hand strip as wide as a vertical scroll bar, so the rows keep that room
        ' free.
        Padding = New Padding(0, 0, SystemInformation.VerticalScrollBarWidth, 0)
    End Sub

    ''' <summary>
    ''' Adds a row with the file name, its extension and a download button.
    ''' </summary>
    Public Sub AddFoundFileRow(ByVal commandLine As Captvty.StreamProviderSelector.FoundFileCommandLine)
        ' The text stays editable and is read back only when the button is clicked, so any edit
        ' changes the saved file name.
        Dim nameBox As New TextBox With {
            .Text = commandLine.GetName(),
            .Dock = DockStyle.Top,
            .Margin = New Padding(0, 3, 3, 3)
        }
        ' StartDownload appends this whole text to the file name, and stores it without its first
        ' character as the item's extension.
        Dim extensionLabel As New Label With {
            .AutoSize = True,
            .Dock = DockStyle.Left,
            .Margin = New Padding(0, 0, 50, 0),
            .TextAlign = ContentAlignment.MiddleLeft,
            .Text = StringTable.aug(-352567290) & commandLine.GetExtension()
        }
        Dim downloadButton As New Button With {
            .AutoSize = True,
            .Text = StringTable.aug(-352567282)
        }
        ' The Tag is the only link from the button back to what it should download.
        downloadButton.Tag = commandLine
        ' .NET's BeginErrorReadLine, called after the process starts, needs UseShellExecute off
        ' and standard error redirected, so the start info is set up here in advance.
        If commandLine.GetKind() = Captvty.DownloadListViewItem.DownloaderKind.External AndAlso commandLine.GetStartInfo() IsNot Nothing Then
            With DirectCast(downloadButton.Tag, Captvty.StreamProviderSelector.FoundFileCommandLine).GetStartInfo()
                .CreateNoWindow = True
                .ErrorDialog = False
                .UseShellExecute = False
                .RedirectStandardError = True
            End With
        End If
        ' The lambda captures this row's own button, which StartDownload uses to find the row.
        AddHandler downloadButton.Click, Sub() StartDownload(downloadButton)
        ' Order matters here, because StartDownload takes the name box two columns and the label
        ' one column left of the button.
        ' The cells are given, because Mono's GetControlFromPosition finds only placed controls.
        Dim row As Integer = If(Controls.Count = 0, 0, GetPositionFromControl(Controls(Controls.Count - 1)).Row + 1)
        ' The row is one past the row of the last control, or 0 when the panel is empty; e.g.
        ' after a row at 2, these controls go to row 3.
        Controls.Add(nameBox, 0, row)
        Controls.Add(extensionLabel, 1, row)
        Controls.Add(downloadButton, 2, row)
    End Sub

    ''' <summary>
    ''' Adds an empty row.
    ''' </summary>
    Public Sub AddSpacerRow()
        Dim spacer As New Label()
        spacer.AutoSize = False
        spacer.Height = 0
        ' No cell is given, so the panel places the zero-height label itself; the next
        ' AddFoundFileRow then takes the row after it.
        Controls.Add(spacer)
    End Sub

    Private Sub StartDownload(ByVal button As Button)
        ' Switches to the programs tab and repaints it at once, before the download work below
        ' runs.
        AppHost.Current().MainForm().tcMain.SelectedTab = AppHost.Current().MainForm().GetProgramsTab()
        AppHost.Current().MainForm().tcMain.Refresh()
        Dim cell As TableLayoutPanelCellPosition = GetPositionFromControl(button)
        ' These lookups only work because AddFoundFileRow put the name box two columns and the
        ' label one column left of the button.
        Dim nameBox As TextBox = CType(GetControlFromPosition(cell.Column - 2, cell.Row), TextBox)
        Dim extensionLabel As Label = CType(GetControlFromPosition(cell.Column - 1, cell.Row), Label)
        Dim safeName As String = Captvty.Functions.cgy(nameBox.Text)
        Dim fileName As String = safeName & StringTable.aug(-352567172) & extensionLabel.Text
        ' Creates the download folder if it is missing; this does nothing if the folder already
        ' exists.
        IO.Directory.CreateDirectory(IO.Path.Combine(AppConfig.AppVersion, StringTable.aug(-352566793)))
        Dim commandLine As Captvty.StreamProviderSelector.FoundFileCommandLine = CType(button.Tag, Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim dumper As DumpProcess

        ' The external path runs a separate process, registers it in the list and returns early;
        ' the path below is used only for the other kinds.
        If commandLine.GetKind() = Captvty.DownloadListViewItem.DownloaderKind.External Then
            dumper = New DumpProcess()
            AddHandler dumper.ErrorDataReceived, AddressOf CType(FindForm(), Captvty.Main).externalDumpExeErrorOutputHandler
            AddHandler dumper.Exited, AddressOf CType(FindForm(), Captvty.Main).externalDumpExeExitHandler
            With dumper
                .acb(0UI)
                .acd(safeName)
                .acn(IO.Path.Combine(AppConfig.AppVersion, StringTable.aug(-352566793), Captvty.Functions.cgs(fileName)))
                .StartInfo = commandLine.GetStartInfo()
                .StartInfo.WorkingDirectory = IO.Path.Combine(AppConfig.AppVersion, StringTable.aug(-352566793))
                ' Keeps only the arguments before the first occurrence of the separator, or all of
                ' them if it does not occur, and then appends the output file name.
                .StartInfo.Arguments = .StartInfo.Arguments.Split(New String() {StringTable.aug(-352567189)}, StringSplitOptions.None)(0)
                .StartInfo.Arguments &= StringTable.aug(-352566901) & Captvty.Functions.cgs(fileName) & StringTable.aug(-352566937)
                ' .NET raises Exited only when EnableRaisingEvents is true, so without it the exit
                ' handler added above would never run.
                .EnableRaisingEvents = True
            End With
            If dumper.StartInfo.FileName = AppConfig.StoreFolderPath2 Then
                dumper.StartInfo.Arguments &= StringTable.aug(-352567210) & AppConfig.RtmpPort
            End If
            dumper.Start()
            ' Invoke runs the list update on the main form's thread and waits for it to finish.
            AppHost.Current().MainForm().Invoke(AppHost.Current().MainForm().DownloadListAddOrAttachItem, New Object() {0UI, dumper.acc(), dumper.Id, dumper.acm(), Captvty.DownloadListViewItem.DownloadState.Downloading, Nothing})
            Captvty.Functions.cgp.xm()
            ' Reading starts only after Start, because the process has no error stream until then.
            dumper.BeginErrorReadLine()
            Return
        End If

        Dim item As New Captvty.DownloadListViewItem()
        item.ImageKey = CStr(0)
        item.SetFileName(IO.Path.Combine(AppConfig.AppVersion, StringTable.aug(-352566793), fileName))
        ' Drops the first character of the label text to get the bare extension.
        item.SetExtension(extensionLabel.Text.Substring(1))
        item.Text = safeName
        ' Adds the uppercased extension, a status text and four empty columns as subitems.
        item.SubItems.AddRange(New String() {item.GetExtension().ToUpper(), StringTable.aug(-352567225), String.Empty, String.Empty, String.Empty, String.Empty})
        AppHost.Current().MainForm().downloadsListView.Items.Add(item)
        ' Any other kind leaves the item in the list with no downloader started.
        Select Case commandLine.GetKind()
            Case Captvty.DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming
                item.StartAdobeDownload(New Captvty.Downloaders.AdobeHTTPDynamicStreaming(commandLine.GetUrl(), item.GetFileName(), commandLine.GetAddress(), commandLine.elk(), commandLine.GetManifestArgument()), commandLine.GetPageUrl())
            Case Captvty.DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming
                item.StartAppleDownload(New Captvty.Downloaders.AppleHTTPLiveStreaming(commandLine.GetUrl(), item.GetFileName(), commandLine.GetAddress(), commandLine.GetCookies()), commandLine.GetPageUrl())
        End Select
    End Sub
End Class
