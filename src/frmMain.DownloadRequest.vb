Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public Class frmMain
    Inherits Form

    Private Sub record_doWork(sender As Object, e As DoWorkEventArgs)
        If TypeOf e.Argument(0) Is ToolProcess Then
            Dim proc As ToolProcess = e.Argument(0)
            Thread.Sleep(3000)

            If proc.Start() Then
                Invoke(downloadListAddOrAttachItem, Nothing, Nothing, proc.Id, proc.GetOutputFileName(),
                       Definitions.DownloadStatus.Resuming, Nothing)
                proc.BeginErrorReadLine()
            End If
        Else
            e.Result = e.Argument(1)
            Dim ID As String = e.Argument(0)
            Dim item As VideoItem = e.Argument(1)
            Dim skipFilenames As Boolean = False

            Try
                skipFilenames = e.Argument(3)
            Catch
            End Try

            Dim selectedFilename As DateTime = item.GetDate()
            Dim fileName As String = Nothing
            Dim directUrl As String = Nothing
            Dim subtitleUrl As String = Nothing
            Dim subtitleFilename As String = Nothing
            Dim cookies As New Dictionary(Of String, Integer)()
            Dim streamType As Common.StreamAction = DirectCast(e.Argument(2), Common.StreamAction)

            Dim stopRequested As Boolean = False

            If TypeOf sender Is DownloadWorker Then
                stopRequested = DirectCast(sender, DownloadWorker).IsStopRequested()
            End If

            getUrls(item, ID, fileName, directUrl, subtitleUrl, subtitleFilename, cookies, streamType, skipFilenames,
                    stopRequested)

            If (String.IsNullOrEmpty(fileName) AndAlso String.IsNullOrEmpty(directUrl) AndAlso
                String.IsNullOrEmpty(subtitleUrl)) OrElse streamType = Common.StreamAction.Expand Then
                If stopRequested Then
                    DirectCast(sender, DownloadWorker).SetCancelled(True)
                End If
                Return
            End If

            Dim procStartInfo As New ProcessStartInfo()
            Dim fullOutputFilename As String = Nothing
            Dim title As String = item.GetTitle()

            If item.GetChannel() = 1UL AndAlso ID > 0 AndAlso item.SubItems.Count = 4 Then
                title = title & StringTable.GetText(-339664961) &
                        Regex.Match(item.SubItems(3).Text, StringTable.GetText(-339626435)).Groups(1).Value &
                        StringTable.GetText(-339661508)
            ElseIf item.GetChannel() = 17UL AndAlso Not String.IsNullOrEmpty(item.GetFullTitle()) Then
                title = item.GetFullTitle()
            ElseIf item.GetChannel() = 6UL OrElse item.GetChannel() = 9UL Then
                title = title & StringTable.GetText(-339651619) &
                        Regex.Match(item.GetEpisode(), StringTable.GetText(-339626435)).Groups(1).Value
            End If

            fullOutputFilename = makeSanitizedOutputFilename(title, item.GetDescription(), item.GetChannel(), ID,
                                                             selectedFilename, item.GetProgramId(), True)

            Try
                Directory.CreateDirectory(Common.OutputFolder)
            Catch ex As Exception
                Invoke(messageBoxDelegate, StringTable.GetText(-339626276) & Common.OutputFolder &
                                           StringTable.GetText(-339626293) & ex.Message, MessageBoxButtons.OK,
                       MessageBoxIcon.Error)
                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                Return
            End Try

            Dim channelFolderName As String = Common.GetFolderName(ChannelData.Names(item.GetChannel() - 1UL))
            Dim optionalFolder As String = Nothing

            If AppSettings.UseChannelFolders Then optionalFolder = channelFolderName

            If AppSettings.UseFileNameFolders AndAlso AppSettings.FileNamePattern.Contains(Path.DirectorySeparatorChar) Then
                optionalFolder = If(optionalFolder Is Nothing, Path.GetDirectoryName(fullOutputFilename),
                                    Path.Combine(optionalFolder, Path.GetDirectoryName(fullOutputFilename)))
            End If

            If AppSettings.RemoveIllegalChars Then
                Common.RemoveIllegalPathChars(optionalFolder)
                Common.RemoveIllegalPathChars(fullOutputFilename)
            End If

            optionalFolder = If(optionalFolder Is Nothing, Common.OutputFolder, Path.Combine(Common.OutputFolder, optionalFolder))
            Directory.CreateDirectory(optionalFolder)
            Dim optionalOutputFilename As String = Path.Combine(optionalFolder, Common.FilterFileName(Path.GetFileName(fullOutputFilename)))
            Dim playDirectFile As Boolean = False

            If Not String.IsNullOrEmpty(fileName) Then

                If fileName.StartsWith(StringTable.GetText(-339668665)) Then
                    Dim statusCode As Integer = Integer.Parse(Common.GetStatusCode(fileName, Nothing, Nothing, Nothing,
                                                                                    Nothing, Nothing, True, Nothing,
                                                                                    Nothing, Nothing, True, 30000,
                                                                                    False, False, Nothing, Nothing))

                    If statusCode <> 200 Then
                        If streamType = Common.StreamAction.Download Then
                            Invoke(messageBoxDelegate, StringTable.GetText(-339626312), MessageBoxButtons.OK,
                                   MessageBoxIcon.Error)
                        Else
                            Invoke(messageBoxDelegate, StringTable.GetText(-339627593), MessageBoxButtons.OK,
                                   MessageBoxIcon.Error)
                        End If

                        Invoke(downloadListUpdateItemDelegate, item, Nothing)
                        Return
                    End If
                End If

                If item.GetChannel() = 12UL Then
                    optionalOutputFilename += Path.GetExtension(fileName)
                Else
                    optionalOutputFilename += StringTable.GetText(-339627252)
                End If

                procStartInfo.FileName = Tools.StreamDumpPath

                procStartInfo.Arguments = StringTable.GetText(-339627213) & fileName & StringTable.GetText(-339667184)

                If streamType = Common.StreamAction.WatchExternal Then
                    procStartInfo.Arguments += StringTable.GetText(-339627220)
                End If

            ElseIf Not String.IsNullOrEmpty(directUrl) Then
                procStartInfo.FileName = Tools.FFmpegPath

                If item.GetChannel() = 1UL Or item.GetChannel() = 10UL Or item.GetChannel() = 11UL Or
                   item.GetChannel() = 20UL Or item.GetChannel() = 68UL Then

                    If directUrl.Split("?"c).First().EndsWith(StringTable.GetText(-339627056)) Then
                        If streamType = Common.StreamAction.Download Then
                            optionalOutputFilename += StringTable.GetText(-339665933)

                            Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                                Case Definitions.DownloadStatus.Terminated
                                    Invoke(messageBoxDelegate, StringTable.GetText(-339627065), Nothing,
                                           MessageBoxIcon.Information)
                                    Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                    Return
                                Case Definitions.DownloadStatus.Downloading
                                    Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                                           MessageBoxIcon.Information)
                                    Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                    Return
                                Case Definitions.DownloadStatus.Paused
                                    Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                    Return
                            End Select

                            e.Result = New List(Of Object) From {Definitions.StreamProtocol.AdobeHTTPDynamicStreaming,
                                                                 New HdsDownloader(directUrl, optionalOutputFilename,
                                                                                   WebHelper.CreateUri(StringTable.GetText(-339642708)), False),
                                                                 item,
                                                                 optionalOutputFilename}
                            Return
                        ElseIf streamType = Common.StreamAction.WatchExternal Then
                            Invoke(downloadListUpdateItemDelegate, item, Nothing)
                            Dim selectedPlayer As Integer = DirectCast(sender, DownloadWorker).GetPlayerIndex()

                            Dim playerProc As New ToolProcess()
                            playerProc.SetStopsByItself(True)
                            playerProc.StartInfo.FileName = AppSettings.Players.GetPlayer(selectedPlayer).GetExecutablePath()
                            playerProc.StartInfo.Arguments = AppSettings.Players.GetPlayer(selectedPlayer).GetStdinArguments(True, False)
                            playerProc.StartInfo.UseShellExecute = False
                            playerProc.StartInfo.ErrorDialog = False
                            playerProc.StartInfo.CreateNoWindow = True
                            playerProc.StartInfo.RedirectStandardInput = True
                            playerProc.Start()
                            playerProc.StandardInput.AutoFlush = True

                            playerProc.SetLogWindow(Invoke(logAddOrAttachItemDelegate,
                                                           ChannelData.Names(item.GetChannel() - 1UL), title, playerProc))

                            Dim hdsDownloader As New HdsDownloader(directUrl, WebHelper.CreateUri(StringTable.GetText(-339642708)), False)
                            hdsDownloader.StartPlayback(playerProc, Me, item.GetDuration(), True)

                            Return
                        End If

                        Return
                    End If

                    If directUrl.Split("?"c).First().EndsWith(StringTable.GetText(-339627099)) Then
                        If streamType = Common.StreamAction.Download Then
                            optionalOutputFilename += StringTable.GetText(-339627095)

                            Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                                Case Definitions.DownloadStatus.Terminated
                                    Invoke(messageBoxDelegate, StringTable.GetText(-339627065), Nothing,
                                           MessageBoxIcon.Information)
                                    Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                    Return
                                Case Definitions.DownloadStatus.Downloading
                                    Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                                           MessageBoxIcon.Information)
                                    Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                    Return
                                Case Definitions.DownloadStatus.Paused
                                    Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                    Return
                            End Select

                            e.Result = New List(Of Object) From {Definitions.StreamProtocol.AppleHTTPLiveStreaming,
                                                                 New HlsDownloader(directUrl, optionalOutputFilename,
                                                                                   WebHelper.CreateUri(StringTable.GetText(-339642708))),
                                                                 item,
                                                                 optionalOutputFilename}

                            Return
                        ElseIf streamType = Common.StreamAction.WatchExternal Then
                            Invoke(downloadListUpdateItemDelegate, item, Nothing)
                            Dim selectedPlayer As Integer = DirectCast(sender, DownloadWorker).GetPlayerIndex()

                            Dim playerProc As New ToolProcess()
                            playerProc.SetStopsByItself(True)
                            playerProc.StartInfo.FileName = AppSettings.Players.GetPlayer(selectedPlayer).GetExecutablePath()
                            playerProc.StartInfo.Arguments = AppSettings.Players.GetPlayer(selectedPlayer).GetStdinArguments(True, False)
                            playerProc.StartInfo.UseShellExecute = False
                            playerProc.StartInfo.ErrorDialog = False
                            playerProc.StartInfo.CreateNoWindow = True
                            playerProc.StartInfo.RedirectStandardInput = True
                            playerProc.Start()
                            playerProc.StandardInput.AutoFlush = True

                            playerProc.SetLogWindow(Invoke(logAddOrAttachItemDelegate,
                                                           ChannelData.Names(item.GetChannel() - 1UL), title, playerProc))

                            Dim hlsDownloader As New HlsDownloader(directUrl, WebHelper.CreateUri(StringTable.GetText(-339642708)))
                            hlsDownloader.StartPlayback(playerProc, Me, item.GetDuration(), True)

                            Return
                        End If

                        Return
                    End If
                End If

                If item.GetChannel() = 2UL OrElse item.GetChannel() = 3UL OrElse item.GetChannel() = 5UL OrElse
                   item.GetChannel() = 14UL OrElse item.GetChannel() = 19UL OrElse item.GetChannel() = 51UL Then

                    If streamType = Common.StreamAction.Download Then
                        If AppSettings.ConvertHlsWithPipe Then
                            Try
                                HlsConverter.Convert(item.GetManifestUrl(), Path.ChangeExtension(optionalOutputFilename, StringTable.GetText(-339647341)))
                            Catch
                            End Try
                        End If

                        Dim oldFilenameCorrector As Boolean = True

                        optionalOutputFilename += If(oldFilenameCorrector, StringTable.GetText(-339627095), StringTable.GetText(-339665933))

                        Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                            Case Definitions.DownloadStatus.Terminated
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627065), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Downloading
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Paused
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                        End Select

                        If oldFilenameCorrector Then

                            e.Result = New List(Of Object) From {Definitions.StreamProtocol.AppleHTTPLiveStreaming,
                                                                 New HlsDownloader(directUrl, optionalOutputFilename,
                                                                                   WebHelper.CreateUri(StringTable.GetText(-339642708))),
                                                                 item,
                                                                 optionalOutputFilename}

                            Return
                        Else

                            e.Result = New List(Of Object) From {Definitions.StreamProtocol.AdobeHTTPDynamicStreaming,
                                                                 New HdsDownloader(directUrl, optionalOutputFilename,
                                                                                   WebHelper.CreateUri(StringTable.GetText(-339642708)), True),
                                                                 item,
                                                                 optionalOutputFilename}

                            Return
                        End If
                    ElseIf streamType = Common.StreamAction.WatchExternal Then
                        Invoke(downloadListUpdateItemDelegate, item, Nothing)
                        Dim selectedPlayer As Integer = DirectCast(sender, DownloadWorker).GetPlayerIndex()

                        Dim playerProc As New ToolProcess()
                        playerProc.SetStopsByItself(True)
                        playerProc.StartInfo.FileName = AppSettings.Players.GetPlayer(selectedPlayer).GetExecutablePath()
                        playerProc.StartInfo.Arguments = AppSettings.Players.GetPlayer(selectedPlayer).GetStdinArguments(True, False)
                        playerProc.StartInfo.UseShellExecute = False
                        playerProc.StartInfo.ErrorDialog = False
                        playerProc.StartInfo.CreateNoWindow = True
                        playerProc.StartInfo.RedirectStandardInput = True
                        playerProc.Start()
                        playerProc.StandardInput.AutoFlush = True

                        playerProc.SetLogWindow(Invoke(logAddOrAttachItemDelegate,
                                                       ChannelData.Names(item.GetChannel() - 1UL), title, playerProc))

                        Dim hlsDownloader As New HlsDownloader(directUrl, WebHelper.CreateUri(StringTable.GetText(-339642708)))
                        hlsDownloader.StartPlayback(playerProc, Me, item.GetDuration(), True)

                        Return
                    End If

                    Return
                ElseIf item.GetChannel() = 6UL Or item.GetChannel() = 9UL Or item.GetChannel() = 22UL Then

                    If streamType = Common.StreamAction.Download Then
                        optionalOutputFilename += StringTable.GetText(-339665933)

                        Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                            Case Definitions.DownloadStatus.Terminated
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627065), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Downloading
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Paused
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                        End Select

                        e.Result = New List(Of Object) From {Definitions.StreamProtocol.AdobeHTTPDynamicStreaming,
                                                             New HdsDownloader(directUrl, optionalOutputFilename,
                                                                               WebHelper.CreateUri(StringTable.GetText(-339642708)), False),
                                                             item,
                                                             optionalOutputFilename}

                        Return
                    ElseIf streamType = Common.StreamAction.WatchExternal Then
                        Invoke(downloadListUpdateItemDelegate, item, Nothing)
                        Dim selectedPlayer As Integer = DirectCast(sender, DownloadWorker).GetPlayerIndex()

                        Dim playerProc As New ToolProcess()
                        playerProc.SetStopsByItself(True)
                        playerProc.StartInfo.FileName = AppSettings.Players.GetPlayer(selectedPlayer).GetExecutablePath()
                        playerProc.StartInfo.Arguments = AppSettings.Players.GetPlayer(selectedPlayer).GetStdinArguments(True, True)
                        playerProc.StartInfo.UseShellExecute = False
                        playerProc.StartInfo.ErrorDialog = False
                        playerProc.StartInfo.CreateNoWindow = True
                        playerProc.StartInfo.RedirectStandardInput = True
                        playerProc.Start()
                        playerProc.StandardInput.AutoFlush = True

                        playerProc.SetLogWindow(Invoke(logAddOrAttachItemDelegate,
                                                       ChannelData.Names(item.GetChannel() - 1UL), title, playerProc))

                        Dim hdsDownloader As New HdsDownloader(directUrl, WebHelper.CreateUri(StringTable.GetText(-339642708)), False)
                        hdsDownloader.StartPlayback(playerProc, Me, item.GetDuration(), True)

                        Return
                    End If

                    Return
                ElseIf (item.GetChannel() = 8UL Or item.GetChannel() = 17UL) AndAlso
                       directUrl.EndsWith(StringTable.GetText(-339627099)) Then
                    If streamType = Common.StreamAction.Download Then
                        optionalOutputFilename += StringTable.GetText(-339627095)

                        Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                            Case Definitions.DownloadStatus.Terminated
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627065), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Downloading
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Paused
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                        End Select

                        e.Result = New List(Of Object) From {Definitions.StreamProtocol.AppleHTTPLiveStreaming,
                                                             New HlsDownloader(directUrl, optionalOutputFilename,
                                                                               WebHelper.CreateUri(StringTable.GetText(-339642708))),
                                                             item,
                                                             optionalOutputFilename}
                        Return
                    ElseIf streamType = Common.StreamAction.WatchExternal Then
                        Invoke(downloadListUpdateItemDelegate, item, Nothing)
                        Dim selectedPlayer As Integer = DirectCast(sender, DownloadWorker).GetPlayerIndex()

                        Dim playerProc As New ToolProcess()
                        playerProc.SetStopsByItself(True)
                        playerProc.StartInfo.FileName = AppSettings.Players.GetPlayer(selectedPlayer).GetExecutablePath()
                        playerProc.StartInfo.Arguments = AppSettings.Players.GetPlayer(selectedPlayer).GetStdinArguments(True, True)
                        playerProc.StartInfo.UseShellExecute = False
                        playerProc.StartInfo.ErrorDialog = False
                        playerProc.StartInfo.CreateNoWindow = True
                        playerProc.StartInfo.RedirectStandardInput = True
                        playerProc.Start()
                        playerProc.StandardInput.AutoFlush = True

                        playerProc.SetLogWindow(Invoke(logAddOrAttachItemDelegate,
                                                       ChannelData.Names(item.GetChannel() - 1UL), title, playerProc))

                        Dim hlsDownloader As New HlsDownloader(directUrl, WebHelper.CreateUri(StringTable.GetText(-339642708)))
                        hlsDownloader.StartPlayback(playerProc, Me, item.GetDuration(), True)

                        Return
                    End If

                    Return
                ElseIf item.GetChannel() = 102UL Then
                    If streamType = Common.StreamAction.Download Then
                        optionalOutputFilename += StringTable.GetText(-339627095)

                        Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                            Case Definitions.DownloadStatus.Terminated
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627065), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Downloading
                                Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                                       MessageBoxIcon.Information)
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                            Case Definitions.DownloadStatus.Paused
                                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                                Return
                        End Select

                        e.Result = New List(Of Object) From {Definitions.StreamProtocol.AppleHTTPLiveStreaming,
                                                             New HlsDownloader(directUrl, optionalOutputFilename,
                                                                               WebHelper.CreateUri(StringTable.GetText(-339642498))),
                                                             item,
                                                             optionalOutputFilename}
                        Return
                    ElseIf streamType = Common.StreamAction.WatchExternal Then
                        Invoke(downloadListUpdateItemDelegate, item, Nothing)
                        Dim selectedPlayer As Integer = DirectCast(sender, DownloadWorker).GetPlayerIndex()

                        Dim playerProc As New ToolProcess()
                        playerProc.SetStopsByItself(True)
                        playerProc.StartInfo.FileName = AppSettings.Players.GetPlayer(selectedPlayer).GetExecutablePath()
                        playerProc.StartInfo.Arguments = AppSettings.Players.GetPlayer(selectedPlayer).GetStdinArguments(True, False)
                        playerProc.StartInfo.UseShellExecute = False
                        playerProc.StartInfo.ErrorDialog = False
                        playerProc.StartInfo.CreateNoWindow = True
                        playerProc.StartInfo.RedirectStandardInput = True
                        playerProc.Start()
                        playerProc.StandardInput.AutoFlush = True

                        playerProc.SetLogWindow(Invoke(logAddOrAttachItemDelegate,
                                                       ChannelData.Names(item.GetChannel() - 1UL), title, playerProc))

                        Dim hlsDownloader As New HlsDownloader(directUrl, WebHelper.CreateUri(StringTable.GetText(-339642498)))
                        hlsDownloader.StartPlayback(playerProc, Me, item.GetDuration(), True)

                        Return
                    End If

                    Return
                ElseIf item.GetChannel() = 48UL AndAlso directUrl.EndsWith(StringTable.GetText(-339665933)) Then
                    directUrl = Path.ChangeExtension(directUrl, StringTable.GetText(-339646634))
                    optionalOutputFilename += StringTable.GetText(-339665933)

                    Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                        Case Definitions.DownloadStatus.Terminated
                            Invoke(messageBoxDelegate, StringTable.GetText(-339627065), Nothing,
                                   MessageBoxIcon.Information)
                            Invoke(downloadListUpdateItemDelegate, item, Nothing)
                            Return
                        Case Definitions.DownloadStatus.Downloading
                            Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                                   MessageBoxIcon.Information)
                            Invoke(downloadListUpdateItemDelegate, item, Nothing)
                            Return
                    End Select

                    If streamType = Common.StreamAction.Download Then
                        e.Result = New List(Of Object) From {Definitions.StreamProtocol.HTTP,
                                                             New HttpDownloader(directUrl, optionalOutputFilename),
                                                             item,
                                                             optionalOutputFilename}
                        Return
                    Else
                        directUrl = Path.ChangeExtension(directUrl, StringTable.GetText(-339647310))
                        playDirectFile = True
                    End If

                Else
                    Dim fromMasterList As Boolean = False
                    Dim customHeaders As String = Nothing

                    If directUrl.StartsWith(StringTable.GetText(-339627425)) Then
                        fromMasterList = True
                        customHeaders = directUrl.Split(","c)(1)
                        directUrl = directUrl.Split(","c)(2)
                    End If

                    Dim totalIndexesStatusCode As Integer = Integer.Parse(Common.GetStatusCode(directUrl, Nothing, Nothing,
                                                                                                 Nothing, Nothing, Nothing,
                                                                                                 True, Nothing, Nothing,
                                                                                                 Nothing, True, 30000,
                                                                                                 False, False, Nothing,
                                                                                                 Nothing))

                    If totalIndexesStatusCode <> 200 Then
                        If totalIndexesStatusCode = 403 Or totalIndexesStatusCode = 401 Then
                            Invoke(messageBoxDelegate, StringTable.GetText(-339627452), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ElseIf streamType = Common.StreamAction.Download Then
                            Invoke(messageBoxDelegate, StringTable.GetText(-339626312), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            Invoke(messageBoxDelegate, StringTable.GetText(-339627308), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                        Invoke(downloadListUpdateItemDelegate, item, Nothing)
                        Return
                    End If

                    If fromMasterList Then
                        optionalOutputFilename = optionalOutputFilename & StringTable.GetText(-339667341) & customHeaders
                    Else
                        If item.GetChannel() = 37UL Then
                            optionalOutputFilename += Path.GetExtension(directUrl)
                        Else
                            optionalOutputFilename += StringTable.GetText(-339636820)
                        End If
                    End If

                    procStartInfo.Arguments = StringTable.GetText(-339667184) & directUrl & StringTable.GetText(-339667184)

                    If streamType <> Common.StreamAction.WatchExternal Then procStartInfo.Arguments += StringTable.GetText(-339637165)

                    procStartInfo.Arguments += StringTable.GetText(-339637177)

                End If
            ElseIf Not String.IsNullOrEmpty(subtitleUrl) Then
                procStartInfo.FileName = Tools.SubDumpPath
                optionalOutputFilename += StringTable.GetText(-339665933)

                If item.GetChannel() = 13UL Then
                    procStartInfo.Arguments = Regex.Replace(subtitleUrl, StringTable.GetText(-339637195), StringTable.GetText(-339637037),
                                                            RegexOptions.IgnoreCase)
                ElseIf item.GetChannel() = 15UL OrElse item.GetChannel() = 24UL Then
                    procStartInfo.Arguments = Regex.Replace(subtitleUrl, StringTable.GetText(-339637003), StringTable.GetText(-339637096))
                ElseIf item.GetChannel() = 102UL Then
                    procStartInfo.Arguments = StringTable.GetText(-339637082) &
                                              subtitleUrl.Replace(StringTable.GetText(-339637075), StringTable.GetText(-339636385)) &
                                              StringTable.GetText(-339667184)
                Else
                    procStartInfo.Arguments = StringTable.GetText(-339637082) & subtitleUrl & StringTable.GetText(-339667184)
                End If

                procStartInfo.Arguments = procStartInfo.Arguments & StringTable.GetText(-339667185) & Tools.InstanceId

                If item.GetChannel() = 13UL OrElse item.GetChannel() = 18UL Then
                    procStartInfo.Arguments += StringTable.GetText(-339667003)
                End If

                If streamType = Common.StreamAction.Download Then procStartInfo.Arguments += StringTable.GetText(-339666997)
            End If

            If streamType = Common.StreamAction.Download Then
                Select Case Invoke(downloadListPrepareItemAndGetStatusDelegate, optionalOutputFilename)
                    Case Definitions.DownloadStatus.Downloading
                        Invoke(messageBoxDelegate, StringTable.GetText(-339627032), Nothing,
                               MessageBoxIcon.Information)
                        procStartInfo = Nothing
                        Invoke(downloadListUpdateItemDelegate, item, Nothing)
                        Return
                    Case Definitions.DownloadStatus.Terminated
                        If System.Windows.Forms.DialogResult.No = Invoke(messageBoxDelegate, StringTable.GetText(-339636416),
                                                                          MessageBoxButtons.YesNo, MessageBoxIcon.Information) Then
                            procStartInfo = Nothing
                            Invoke(downloadListUpdateItemDelegate, item, Nothing)
                            Return
                        End If
                End Select
            End If

            If Not String.IsNullOrEmpty(subtitleUrl) Then
                If streamType = Common.StreamAction.Download Then
                    Invoke(downloadListAddOrAttachItem, item.GetChannel(), title, 0, optionalOutputFilename,
                           Definitions.DownloadStatus.Initialize, item)
                End If

                If cookies.Count > 0 Then
                    procStartInfo.Arguments = procStartInfo.Arguments & StringTable.GetText(-339636283) &
                                              cookies.ElementAt(0).Key & StringTable.GetText(-339636280) &
                                              cookies.ElementAt(0).Value
                End If

                Dim subDump As New ToolProcess
                With subDump
                    .StartInfo.FileName = Tools.SubDumpPath
                    .StartInfo.Arguments = procStartInfo.Arguments & StringTable.GetText(-339667628)
                    .StartInfo.CreateNoWindow = True
                    .StartInfo.ErrorDialog = False
                    .StartInfo.UseShellExecute = False
                    .StartInfo.RedirectStandardError = True
                    .Start()
                End With

                Dim subDumpError As String = subDump.StandardError.ReadToEnd()
                subDump.WaitForExit()
                subDump.Dispose()

                If Not subDumpError.Contains(StringTable.GetText(-339636225)) Then
                    Dim err As New ErrorReport()

                    If streamType = Common.StreamAction.Download Then
                        Invoke(downloadListAddOrAttachItem, item.GetChannel(), Nothing, 0, optionalOutputFilename,
                               Definitions.DownloadStatus.ConnectionFailed, item)
                    End If

                    err.Details = Nothing

                    For Each errorMatch As Match In Regex.Matches(subDumpError, StringTable.GetText(-339667787))
                        If Not errorMatch.Groups(1).Value.Contains(StringTable.GetText(-339636241)) Then
                            err.Details = err.Details & errorMatch.Groups(1).Value.Trim() & StringTable.GetText(-339661489)
                        End If
                    Next

                    err.Message = StringTable.GetText(-339636324) & Chr(160) & title & Chr(160) &
                                  StringTable.GetText(-339636310) & item.GetDate()

                    If Not String.IsNullOrEmpty(err.Details) AndAlso err.Details.Contains(StringTable.GetText(-339636642)) AndAlso
                       (item.GetChannel() = 6UL OrElse item.GetChannel() = 9UL OrElse item.GetChannel() = 22UL) Then
                        err.Message += StringTable.GetText(-339636614)
                        err.Details = Nothing
                    ElseIf (Not String.IsNullOrEmpty(err.Details) AndAlso err.Details.Contains(StringTable.GetText(-339637865))) OrElse
                           (Not String.IsNullOrEmpty(err.Details) AndAlso err.Details.Contains(StringTable.GetText(-339637880)) AndAlso
                            item.GetChannel() = 7UL) Then
                        err.Message += StringTable.GetText(-339637853)
                        err.Details = Nothing
                    Else
                        err.Message = err.Message & StringTable.GetText(-339638175) & ChannelData.Names(item.GetChannel() - 1UL) &
                                      StringTable.GetText(-339638216) & ChannelData.Names(item.GetChannel() - 1UL) &
                                      StringTable.GetText(-339626858) & Application.ProductName & StringTable.GetText(-339626866)
                    End If

                    Try
                        Invoke(New ShowErrorCallback(AddressOf err.Show))
                    Catch
                        Invoke(messageBoxDelegate, err.Message & StringTable.GetText(-339637666) & err.Details, Nothing,
                               MessageBoxIcon.Error)
                    End Try

                    Invoke(downloadListUpdateItemDelegate, item, Nothing)
                    Return
                End If
            End If

            procStartInfo.CreateNoWindow = True
            procStartInfo.ErrorDialog = False
            procStartInfo.UseShellExecute = False

            If streamType = Common.StreamAction.Download Then
                procStartInfo.WorkingDirectory = optionalFolder
                procStartInfo.Arguments = procStartInfo.Arguments & StringTable.GetText(-339666948) &
                                          Path.GetFileName(optionalOutputFilename) & StringTable.GetText(-339667184)
                procStartInfo.RedirectStandardOutput = True
                procStartInfo.RedirectStandardError = True
                Dim proc As New ToolProcess
                AddHandler proc.ErrorDataReceived, AddressOf downloadProcess_ErrorDataReceived
                AddHandler proc.Exited, AddressOf downloadProcess_Exited
                With proc
                    .SetChannel(item.GetChannel())
                    .SetTitle(title)
                    .SetOutputFileName(optionalOutputFilename)
                    .StartInfo = procStartInfo
                    .EnableRaisingEvents = True
                    .Start()
                End With
                Invoke(downloadListAddOrAttachItem, item.GetChannel(), title, proc.Id, optionalOutputFilename,
                       Definitions.DownloadStatus.Downloading, item)
                Common.DownloadMonitor.Start()
                proc.BeginErrorReadLine()

            ElseIf streamType = Common.StreamAction.Watch OrElse streamType = Common.StreamAction.WatchExternal Then
                Dim videoDump As New ToolProcess
                Dim selectedPlayer As Integer = DirectCast(sender, DownloadWorker).GetPlayerIndex()

                If playDirectFile Then
                    procStartInfo.FileName = StringTable.GetText(-339667184) &
                                             AppSettings.Players.GetPlayer(selectedPlayer).GetExecutablePath() &
                                             StringTable.GetText(-339667184)
                    procStartInfo.Arguments = AppSettings.Players.GetPlayer(selectedPlayer).GetArguments()
                    procStartInfo.Arguments = procStartInfo.Arguments & StringTable.GetText(-339667184) &
                                              Path.ChangeExtension(directUrl, StringTable.GetText(-339646634)) &
                                              StringTable.GetText(-339667184)
                Else
                    procStartInfo.Arguments = StringTable.GetText(-339637691) & procStartInfo.FileName &
                                              StringTable.GetText(-339641650) & procStartInfo.Arguments &
                                              StringTable.GetText(-339637685) &
                                              AppSettings.Players.GetPlayer(selectedPlayer).GetArguments()
                    videoDump.SetPlayerProcessName(AppSettings.Players.GetPlayer(selectedPlayer).GetProcessName())
                    procStartInfo.FileName = StringTable.GetText(-339637647)
                End If
                With videoDump
                    .SetChannel(item.GetChannel())
                    .SetTitle(title)
                    .StartInfo = procStartInfo
                    .EnableRaisingEvents = True
                    .Start()
                End With

                Invoke(downloadListUpdateItemDelegate, item, Nothing)
                If Not playDirectFile Then
                    videoDump.SetLogWindow(Invoke(logAddOrAttachItemDelegate, ChannelData.Names(item.GetChannel() - 1UL),
                                                  title, videoDump))
                End If
            End If
        End If
    End Sub

End Class
