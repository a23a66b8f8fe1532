Imports System.Reflection
Imports Captvty
Imports Captvty.Downloaders

Public Class DownloadsTabTests
    Inherits WindowTest

    Private Shared Sub Click(link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(Nothing)})
    End Sub

    Private Shared Function NewRow(window As Main, file As String) As DownloadListViewItem
        Dim row As New DownloadListViewItem()
        row.SetFileName(file)
        row.SetExtension("ts")
        row.Text = Path.GetFileNameWithoutExtension(file)
        row.SubItems.AddRange(New String() {"TS", String.Empty, String.Empty, String.Empty, String.Empty, String.Empty})
        window.downloadsListView.Items.Add(row)
        Return row
    End Function

    <Fact>
    Public Sub FinishedRowsAreClearedAndARunningOnePausesAndResumesToTheWholeFile()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim segments As Byte()() = Enumerable.Range(1, 4).Select(Function(n) Enumerable.Range(0, 3).SelectMany(
            Function(packet) New Byte() {&H47, CByte(n), CByte(packet)}.Concat(Enumerable.Repeat(CByte(n), 185))).ToArray()).ToArray()
        Dim list As String = "#EXTM3U" & vbLf & String.Concat(Enumerable.Range(1, 4).Select(Function(n) "#EXTINF:4," & vbLf & "s" & n & ".ts" & vbLf)) & "#EXT-X-ENDLIST" & vbLf
        Using server As New LocalServer(), window As Main = AppHost.GetMainForm()
            server.Add("short.m3u8", "#EXTM3U" & vbLf & "#EXTINF:4," & vbLf & "s1.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
            server.Add("long.m3u8", list)
            For n As Integer = 1 To 4
                server.Files("s" & n & ".ts") = segments(n - 1)
            Next
            Dim gate As New Threading.ManualResetEvent(False)
            server.Gates("s3.ts") = gate
            window.Show()
            window.mainTabControl.SelectedTab = window.downloadsTab
            For Each name As String In {"short.ts", "short2.ts"}
                Dim finished As DownloadListViewItem = NewRow(window, Path.Combine(folder, name))
                finished.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & "short.m3u8", finished.GetFileName(), Nothing, Nothing), server.Address & "short.m3u8")
                Assert.True(ProgrammeListingTests.WaitFor(Function() finished.GetState() = DownloadListViewItem.DownloadState.Terminated))
            Next
            Dim running As DownloadListViewItem = NewRow(window, Path.Combine(folder, "long.ts"))
            running.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & "long.m3u8", running.GetFileName(), Nothing, Nothing), server.Address & "long.m3u8")
            Assert.True(ProgrammeListingTests.WaitFor(Function() running.SubItems(2).Text.EndsWith("%")))

            Click(window.clearListLink)
            Assert.Equal({running}, window.downloadsListView.Items.Cast(Of DownloadListViewItem)().ToArray())

            running.Selected = True
            window.pauseDownloadButton.PerformClick()
            gate.Set()
            Assert.True(ProgrammeListingTests.WaitFor(Function() running.GetState() = DownloadListViewItem.DownloadState.Paused), running.SubItems(2).Text)
            Assert.True(IO.File.ReadAllBytes(running.GetFileName()).Length < segments.Sum(Function(s) s.Length))
            Assert.True(window.pauseDownloadButton.Enabled)
            window.pauseDownloadButton.PerformClick()
            Assert.True(ProgrammeListingTests.WaitFor(Function() running.GetState() = DownloadListViewItem.DownloadState.Terminated))
            Assert.Equal(segments.SelectMany(Function(s) s).ToArray(), IO.File.ReadAllBytes(running.GetFileName()))
            window.Close()
        End Using
        AppConfig.SetIsClosing(False)
    End Sub

    <Fact>
    Public Sub SleepRunsOnceWhenTheLastDownloadEndsAndNotAfterAPause()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        ' A stand-in for the command, first in PATH before Sleep is chosen: it only writes down its
        ' arguments.
        Dim calls As String = Path.Combine(folder, "calls.txt")
        IO.File.WriteAllText(Path.Combine(folder, "systemctl"), "#!/bin/sh" & vbLf & "echo ""$@"" >> '" & calls & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(folder, "systemctl")).WaitForExit()
        Dim previous As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", folder & Path.PathSeparator & previous)
        ' Windows of other tests closed with downloads running leave them counted.
        GetType(Functions.DownloadCounter).GetField("_running", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Functions.DownloadQueue, 0)
        Using server As New LocalServer(), window As New Main()
            Try
                server.Add("short.m3u8", "#EXTM3U" & vbLf & "#EXTINF:4," & vbLf & "s1.ts" & vbLf & "#EXT-X-ENDLIST" & vbLf)
                server.Add("long.m3u8", "#EXTM3U" & vbLf & String.Concat(Enumerable.Range(1, 3).Select(Function(n) "#EXTINF:4," & vbLf & "s" & n & ".ts" & vbLf)) & "#EXT-X-ENDLIST" & vbLf)
                For n As Integer = 1 To 3
                    server.Files("s" & n & ".ts") = New Byte() {&H47}.Concat(New Byte(186) {}).ToArray()
                Next
                Dim gate As New Threading.ManualResetEvent(False)
                server.Gates("s2.ts") = gate
                window.Show()
                window.mainTabControl.SelectedTab = window.downloadsTab
                AppHost.GetMainForm().computerStateComboBox.SelectedIndex = 1
                Dim running As DownloadListViewItem = NewRow(window, Path.Combine(folder, "long.ts"))
                running.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & "long.m3u8", running.GetFileName(), Nothing, Nothing), server.Address & "long.m3u8")
                Assert.True(ProgrammeListingTests.WaitFor(Function() running.SubItems(2).Text.EndsWith("%")))
                Dim finished As DownloadListViewItem = NewRow(window, Path.Combine(folder, "short.ts"))
                finished.StartAppleDownload(New AppleHTTPLiveStreaming(server.Address & "short.m3u8", finished.GetFileName(), Nothing, Nothing), server.Address & "short.m3u8")
                Assert.True(ProgrammeListingTests.WaitFor(Function() finished.GetState() = DownloadListViewItem.DownloadState.Terminated))

                running.Selected = True
                window.pauseDownloadButton.PerformClick()
                gate.Set()
                Assert.True(ProgrammeListingTests.WaitFor(Function() running.GetState() = DownloadListViewItem.DownloadState.Paused))
                Assert.False(ProgrammeListingTests.WaitFor(Function() IO.File.Exists(calls), 1000))
                window.pauseDownloadButton.PerformClick()
                Assert.True(ProgrammeListingTests.WaitFor(Function() IO.File.Exists(calls) AndAlso IO.File.ReadAllText(calls) <> String.Empty))
                Assert.Equal({"suspend"}, IO.File.ReadAllLines(calls))
            Finally
                AppHost.GetMainForm().computerStateComboBox.SelectedIndex = 0
                window.Close()
                AppConfig.SetIsClosing(False)
                Environment.SetEnvironmentVariable("PATH", previous)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RemovingTheSelectedRowsKeepsTheRunningOnes()
        Using window As New Main()
            window.Show()
            window.mainTabControl.SelectedTab = window.downloadsTab
            Dim running As DownloadListViewItem = NewRow(window, "running.ts")
            running.SetState(DownloadListViewItem.DownloadState.Downloading)
            Dim paused As DownloadListViewItem = NewRow(window, "paused.ts")
            paused.SetState(DownloadListViewItem.DownloadState.Paused)
            running.Selected = True
            paused.Selected = True
            window.downloadsListView.DeleteSelectedFiles(False)
            Assert.Equal({running}, window.downloadsListView.Items.Cast(Of DownloadListViewItem)().ToArray())
            Dim file As String = Path.GetTempFileName()
            Dim finished As DownloadListViewItem = NewRow(window, file)
            finished.SetState(DownloadListViewItem.DownloadState.Terminated)
            finished.Selected = True
            window.downloadsListView.DeleteSelectedFiles(True)
            Assert.False(IO.File.Exists(file))
        End Using
    End Sub

    <Fact>
    Public Sub ARunningRowPastItsEstimateIsPainted()
        Using window As New Main(), picture As New Bitmap(200, 20), graphics As Graphics = Graphics.FromImage(picture)
            Dim row As DownloadListViewItem = NewRow(window, "programme.ts")
            row.SetState(DownloadListViewItem.DownloadState.Downloading)
            row.SubItems(2).Text = "?%"
            Dim paint As New DrawListViewSubItemEventArgs(graphics, New Rectangle(0, 0, 200, 20), row, row.SubItems(2), 0, 2, window.downloadsListView.Columns(2), ListViewItemStates.Default)
            GetType(ListView).GetMethod("OnDrawSubItem", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window.downloadsListView, New Object() {paint})
        End Using
    End Sub

End Class
