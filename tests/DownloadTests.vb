Imports System.Security.Cryptography
Imports Captvty
Imports Captvty.Downloaders

Public Class DownloadTests
    Inherits WindowTest

    ''' <summary>
    ''' Three MPEG-TS segments of five packets each, every packet marked with its segment and
    ''' number.
    ''' </summary>
    Private Shared Function Segments() As Byte()()
        Return Enumerable.Range(1, 3).Select(Function(segment) Enumerable.Range(0, 5).SelectMany(
            Function(packet) New Byte() {&H47, CByte(segment), CByte(packet)}.Concat(Enumerable.Repeat(CByte(segment * 16 + packet), 185))).ToArray()).ToArray()
    End Function

    Private Shared Function Encrypt(data As Byte(), key As Byte(), iv As Byte()) As Byte()
        Using aes As Aes = Aes.Create()
            Using encryptor As ICryptoTransform = aes.CreateEncryptor(key, iv)
                Return encryptor.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Using
    End Function

    Private Shared Function SequenceIV(number As Integer) As Byte()
        Dim iv(15) As Byte
        iv(15) = CByte(number)
        Return iv
    End Function

    ''' <summary>
    ''' Downloads through a row of the downloads list, as the program starts one; the row when it
    ''' has ended.
    ''' </summary>
    Private Shared Function Download(window As Main, file As String, start As Action(Of DownloadListViewItem)) As DownloadListViewItem
        Dim row As New DownloadListViewItem()
        row.SetFileName(file)
        row.SetExtension(Path.GetExtension(file).TrimStart("."c))
        row.Text = Path.GetFileNameWithoutExtension(file)
        row.SubItems.AddRange(New String() {row.GetExtension().ToUpper(), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
        window.downloadsListView.Items.Add(row)
        start(row)
        ProgrammeListingTests.WaitFor(Function() row.GetState() <> DownloadListViewItem.DownloadState.Downloading)
        Return row
    End Function

    <Fact>
    Public Sub EncryptedHlsStreamDownloadsToOneFileThroughItsRow()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim key As Byte() = Enumerable.Range(1, 16).Select(Function(n) CByte(n)).ToArray()
        Dim iv As Byte() = Enumerable.Range(100, 16).Select(Function(n) CByte(n)).ToArray()
        Using server As New LocalServer(), window As New Main()
            server.Files("key.bin") = key
            server.Add("master.m3u8", "#EXTM3U" & vbLf & "#EXT-X-STREAM-INF:BANDWIDTH=800000" & vbLf & "media.m3u8" & vbLf)
            server.Add("media.m3u8", "#EXTM3U" & vbLf & "#EXT-X-MEDIA-SEQUENCE:7" & vbLf & "#EXT-X-KEY:METHOD=AES-128,URI=""key.bin"",IV=0x" & BitConverter.ToString(iv).Replace("-", "") & vbLf &
                       "#EXTINF:4," & vbLf & "s1.ts" & vbLf & "#EXTINF:4," & vbLf & "s2.ts" & vbLf & "#EXTINF:4," & vbLf & "s3.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
            Dim plain As Byte()() = Segments()
            For i As Integer = 0 To 2
                server.Files("s" & (i + 1) & ".ts") = Encrypt(plain(i), key, iv)
            Next
            window.Show()
            Dim file As String = Path.Combine(folder, "programme.ts")
            Dim row As DownloadListViewItem = Download(window, file, Sub(r) r.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & "master.m3u8", file, Nothing, Nothing), server.Address & "master.m3u8"))

            Assert.Equal(DownloadListViewItem.DownloadState.Terminated, row.GetState())
            Assert.Equal("Done", row.SubItems(2).Text)
            Assert.Equal(plain.SelectMany(Function(segment) segment).ToArray(), IO.File.ReadAllBytes(file))
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub HlsSegmentsTakeTheSequenceNumberAsIVOrAreClearWithMethodNone()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim key As Byte() = Enumerable.Range(1, 16).Select(Function(n) CByte(n)).ToArray()
        Dim plain As Byte()() = Segments()
        Using server As New LocalServer(), window As New Main()
            server.Files("key.bin") = key
            server.Add("sequence.m3u8", "#EXTM3U" & vbLf & "#EXT-X-MEDIA-SEQUENCE:7" & vbLf & "#EXT-X-KEY:METHOD=AES-128,URI=""key.bin""" & vbLf &
                       "#EXTINF:4," & vbLf & "e1.ts" & vbLf & "#EXTINF:4," & vbLf & "e2.ts" & vbLf & "#EXTINF:4," & vbLf & "e3.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
            server.Add("clear.m3u8", "#EXTM3U" & vbLf & "#EXT-X-KEY:METHOD=NONE" & vbLf &
                       "#EXTINF:4," & vbLf & "c1.ts" & vbLf & "#EXTINF:4," & vbLf & "c2.ts" & vbLf & "#EXTINF:4," & vbLf & "c3.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
            For i As Integer = 0 To 2
                server.Files("e" & (i + 1) & ".ts") = Encrypt(plain(i), key, SequenceIV(7 + i))
                server.Files("c" & (i + 1) & ".ts") = plain(i)
            Next
            window.Show()
            For Each list As String In {"sequence", "clear"}
                Dim file As String = Path.Combine(folder, list & ".ts")
                Dim row As DownloadListViewItem = Download(window, file, Sub(r) r.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & list & ".m3u8", file, Nothing, Nothing), server.Address & list & ".m3u8"))
                Assert.Equal(DownloadListViewItem.DownloadState.Terminated, row.GetState())
                Assert.Equal(plain.SelectMany(Function(segment) segment).ToArray(), IO.File.ReadAllBytes(file))
            Next
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub HlsStreamWhoseKeyCannotBeFetchedFailsInsteadOfStoringItsSegmentsEncrypted()
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ts")
        Dim plain As Byte()() = Segments()
        Using server As New LocalServer(), window As New Main()
            server.Add("media.m3u8", "#EXTM3U" & vbLf & "#EXT-X-KEY:METHOD=AES-128,URI=""missing.bin""" & vbLf &
                       String.Concat(Enumerable.Range(1, 3).Select(Function(n) "#EXTINF:4," & vbLf & "s" & n & ".ts" & vbLf)) & "#EXT-X-ENDLIST" & vbLf)
            For i As Integer = 0 To 2
                server.Files("s" & (i + 1) & ".ts") = plain(i)
            Next
            window.Show()
            Dim row As DownloadListViewItem = Download(window, file, Sub(r) r.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & "media.m3u8", file, Nothing, Nothing), server.Address & "media.m3u8"))
            Assert.Equal("Connection failed", row.SubItems(2).Text)
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub LiveHlsListNumberedFromOneTakesTheNextSegmentsOnce()
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ts")
        Dim plain As Byte()() = Segments()
        Using server As New LocalServer(), window As New Main()
            server.Add("live.m3u8", "#EXTM3U" & vbLf & String.Concat(Enumerable.Range(1, 2).Select(Function(n) "#EXTINF:4," & vbLf & "s_" & n & ".ts" & vbLf)))
            For i As Integer = 0 To 2
                server.Files("s_" & (i + 1) & ".ts") = plain(i)
            Next
            window.Show()
            Dim row As DownloadListViewItem = Download(window, file, Sub(r) r.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & "live.m3u8", file, Nothing, Nothing), server.Address & "live.m3u8"))
            Assert.Equal(DownloadListViewItem.DownloadState.Terminated, row.GetState())
            Assert.Equal(plain.SelectMany(Function(segment) segment).ToArray(), IO.File.ReadAllBytes(file))
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    Private Shared Function Box(type As String, ParamArray parts As Byte()()) As Byte()
        Dim body As Byte() = parts.SelectMany(Function(part) part).ToArray()
        Return BigEndian(8 + body.Length).Concat(Text.Encoding.ASCII.GetBytes(type)).Concat(body).ToArray()
    End Function

    Private Shared Function BigEndian(value As Integer) As Byte()
        Return New Byte() {CByte(value >> 24 And 255), CByte(value >> 16 And 255), CByte(value >> 8 And 255), CByte(value And 255)}
    End Function

    Private Shared Function FlvTag(timestamp As Integer, payload As Byte()) As Byte()
        Dim header As Byte() = {9, 0, 0, CByte(payload.Length), 0, 0, CByte(timestamp), 0, 0, 0, 0}
        Return header.Concat(payload).Concat(BigEndian(11 + payload.Length)).ToArray()
    End Function

    <Fact>
    Public Sub HdsStreamDownloadsToOneFlvFile()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim nothingString As Byte() = {0}
        Dim bootstrap As Byte() = Box("abst", New Byte(8) {}, New Byte(19) {}, nothingString, {0}, {0}, nothingString, nothingString,
                                      {1}, Box("asrt", New Byte(3) {}, {0}, BigEndian(1), BigEndian(1), BigEndian(2)),
                                      {1}, Box("afrt", New Byte(3) {}, BigEndian(1000), {0}, BigEndian(1), BigEndian(1), New Byte(7) {}, BigEndian(4000)))
        Dim first As Byte() = FlvTag(0, {1, 2, 3, 4})
        Dim second As Byte() = FlvTag(40, {5, 6, 7})
        Using server As New LocalServer(), window As New Main()
            server.Add("programme.f4m", "<manifest xmlns=""http://ns.adobe.com/f4m/1.0""><duration>8</duration><bootstrapInfo profile=""named"" id=""boot"" url=""boot.abst""/><media url=""stream"" bitrate=""800"" bootstrapInfoId=""boot""/></manifest>")
            server.Files("boot.abst") = bootstrap
            server.Files("streamSeg1-Frag1") = Box("afra", New Byte(3) {}).Concat(Box("mdat", first)).ToArray()
            server.Files("streamSeg1-Frag2") = Box("mdat", second)
            window.Show()
            Dim file As String = Path.Combine(folder, "programme.flv")
            Dim row As DownloadListViewItem = Download(window, file, Sub(r) r.StartAdobeDownload(New AdobeHTTPDynamicStreaming(server.Address & "programme.f4m", file, Nothing, False, Nothing), server.Address & "programme.f4m"))

            Assert.Equal(DownloadListViewItem.DownloadState.Terminated, row.GetState())
            Dim header As Byte() = {&H46, &H4C, &H56, 1, 5, 0, 0, 0, 9, 0, 0, 0, 0}
            Assert.Equal(header.Concat(first).Concat(second).ToArray(), IO.File.ReadAllBytes(file))
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub ExternalProgramsProgressShowsInItsRowUntilItEnds()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "programme.flv")
        Using window As New Main()
            window.Show()
            Dim dumper As New DumpProcess()
            dumper.StartInfo = New ProcessStartInfo("sh", "-c ""echo 1234.567 kB / 12.34 sec '(42.5%)' >&2; sleep 2; echo done > '" & file & "'""") With {.UseShellExecute = False, .RedirectStandardError = True, .CreateNoWindow = True}
            AddHandler dumper.ErrorDataReceived, AddressOf window.externalDumpExeErrorOutputHandler
            AddHandler dumper.Exited, AddressOf window.externalDumpExeExitHandler
            dumper.EnableRaisingEvents = True
            dumper.Start()
            window.Invoke(window.DownloadListAddOrAttachItem, New Object() {0UI, "programme", dumper.Id, file, DownloadListViewItem.DownloadState.Downloading, Nothing})
            dumper.BeginErrorReadLine()
            Dim row As DownloadListViewItem = window.downloadsListView.Items.Cast(Of DownloadListViewItem)().Single()
            Assert.True(ProgrammeListingTests.WaitFor(Function() row.SubItems(2).Text = "42.5%"))
            Assert.Equal("1234.567 kB", row.SubItems(3).Text)
            Assert.True(ProgrammeListingTests.WaitFor(Function() row.GetState() = DownloadListViewItem.DownloadState.Terminated))
            Assert.Equal("Done", row.SubItems(2).Text)
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub PlaylistProbeFollowsRelativeVariantsAgainAndAgain()
        Using server As New LocalServer()
            server.Add("master.m3u8", "#EXTM3U" & vbLf & "#EXT-X-STREAM-INF:BANDWIDTH=800000" & vbLf & "low/media.m3u8" & vbLf & "#EXT-X-STREAM-INF:BANDWIDTH=1600000" & vbLf & "high/media.m3u8" & vbLf)
            server.Add("low/media.m3u8", "#EXTM3U" & vbLf & "#EXTINF:4," & vbLf & "s1.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
            server.Add("high/media.m3u8", "#EXTM3U" & vbLf & "#EXTINF:4," & vbLf & "s1.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
            Dim stream As New AppleHTTPLiveStreaming(server.Address & "master.m3u8", Nothing)
            Dim watch As Stopwatch = Stopwatch.StartNew()
            For i As Integer = 1 To 3
                Assert.True(stream.ProbePlaylist(True))
            Next
            Assert.True(watch.ElapsedMilliseconds < 10000)
        End Using
    End Sub

    <Fact>
    Public Sub WatchWithStartsThePlayerPickedAfterAMissingOneAndShowsTheCaptionWhileItPlays()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        AppConfig.AppVersion = folder
        ' Segments larger than the buffer on the player's input reach it as they come.
        Dim plain As Byte()() = Enumerable.Range(1, 3).Select(Function(n) Enumerable.Repeat(CByte(n), 8192).ToArray()).ToArray()
        Dim size As Integer = plain.Sum(Function(segment) segment.Length)
        ' Players that record what comes on their input: the first is missing at the start.
        Dim players As String() = {Path.Combine(folder, "missing"), Path.Combine(folder, "right")}
        Dim record As Action(Of String) = Sub(player)
                                              IO.File.WriteAllText(player, "#!/bin/sh" & vbLf & "head -c " & size & " > ""$0.ts""" & vbLf)
                                              Process.Start("chmod", "+x " & player).WaitForExit()
                                          End Sub
        record(players(1))
        For i As Integer = 0 To 1
            Functions.WriteIniValue(StringTable.GetString(-352486568), CStr(i), players(i), AppConfig.SettingsFilePath)
        Next
        ' The menu reaches the window through its default instance.
        Using server As New LocalServer(), window As Main = AppHost.Current().MainForm()
            server.Add("media.m3u8", "#EXTM3U" & vbLf & String.Concat(Enumerable.Range(1, 3).Select(Function(n) "#EXTINF:4," & vbLf & "s" & n & ".ts" & vbLf)) & "#EXT-X-ENDLIST" & vbLf)
            For i As Integer = 0 To 2
                server.Files("s" & (i + 1) & ".ts") = plain(i)
            Next
            server.Gates("s3.ts") = New Threading.ManualResetEvent(False)
            Try
                window.Show()
                ' Installed after the start, it stays missing in the list but would record if started.
                record(players(0))
                Dim row As New ChannelListItem With {.Length2 = CUInt(AppData.Channel.TF1), .Source2 = "The film", .Text = "The film", .Identifier2 = server.Address & "media.m3u8"}
                row.SubItems.AddRange(New String() {"The film", "2 mars", "Film"})
                window.programsListView.Items.Add(row)
                row.Selected = True
                window.watchContextMenu.anf(window.programsListView)
                window.watchContextMenu.MenuItems.Cast(Of MenuItem)().Single(Function(item) item.Text.EndsWith("right")).PerformClick()

                Dim received As String = players(1) & ".ts"
                Assert.True(ProgrammeListingTests.WaitFor(Function() IO.File.Exists(received) AndAlso New FileInfo(received).Length = plain(0).Length + plain(1).Length))
                ProgrammeListingTests.WaitFor(Function() False, 500)
                Assert.Single(Application.OpenForms.OfType(Of CaptionForm)())
                server.Gates("s3.ts").Set()
                Assert.True(ProgrammeListingTests.WaitFor(Function() Not Application.OpenForms.OfType(Of CaptionForm)().Any()))
                Assert.Equal(plain.SelectMany(Function(segment) segment).ToArray(), IO.File.ReadAllBytes(received))
                Assert.False(IO.File.Exists(players(0) & ".ts"))
            Finally
                server.Gates("s3.ts").Set()
                Functions.cgs(StringTable.GetString(-352486568), Nothing, Nothing, AppConfig.SettingsFilePath)
                window.Close()
                AppConfig.SetIsClosing(False)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Puts a script at the tool's path in the folder that writes its arguments down, one a line,
    ''' to args.txt in its working folder.
    ''' </summary>
    Friend Shared Sub WriteArgumentsTool(folder As String, toolPath As String)
        Dim tool As String = Path.Combine(folder, toolPath)
        Directory.CreateDirectory(Path.GetDirectoryName(tool))
        IO.File.WriteAllText(tool, "#!/bin/sh" & vbLf & "for a in ""$@""; do printf '%s\n' ""$a""; done > args.txt" & vbLf)
        Process.Start("chmod", "+x " & tool).WaitForExit()
    End Sub

    <Fact>
    Public Sub ProgrammeOfAUserSiteIsDumpedWithItsArgumentsWhole()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' The converter the program names (AppConfig.StoreFolderPath3), here a script that writes
        ' down its arguments.
        WriteArgumentsTool(folder, AppConfig.StoreFolderPath3)
        Dim previous As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        AppConfig.AppVersion = Path.Combine(folder, "downloads")
        Using server As New LocalServer(), window As New Main()
            server.Add("stream.f4m", "<manifest/>")
            Try
                window.Show()
                AppData.SelectedChannelIndex = CInt(AppData.Channel.M6)
                Dim row As New ChannelListItem With {.Length2 = CUInt(AppData.Channel.M6), .Source2 = "The film", .Text = "The film", .Identifier2 = "[site,key1," & server.Address & "stream.f4m"}
                row.Created2 = New Date(2026, 3, 2)
                row.Visible2 = False
                row.SubItems.AddRange(New String() {"The film", "2 mars", "Film"})
                window.programsListView.Items.Add(row)
                row.Selected = True
                window.Download(False)
                Dim arguments As String = Path.Combine(AppConfig.AppVersion, "args.txt")
                Assert.True(ProgrammeListingTests.WaitFor(Function() IO.File.Exists(arguments) AndAlso window.downloadsListView.Items.Count = 1))
                ProgrammeListingTests.WaitFor(Function() IO.File.ReadAllLines(arguments).Length >= 6)
                Assert.Equal({server.Address & "stream.f4m", "-debug", "-rtmpvercustom", "", "-o", "The film - 2026-03-02_key1"}, IO.File.ReadAllLines(arguments))
            Finally
                window.Close()
                AppConfig.SetIsClosing(False)
                Environment.CurrentDirectory = previous
            End Try
        End Using
    End Sub

End Class
