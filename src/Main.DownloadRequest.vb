Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Captvty.Downloaders

Partial Public Class Main
    Inherits Form

    Private Sub ProcessDownloadRequest(sender As Object, e As DoWorkEventArgs)
        Dim context As New DownloadContext(Nothing)
        Dim autodubd As Boolean = False
        If TypeOf e.Argument(0) Is DumpProcess Then
            Dim myProcess As DumpProcess = DirectCast(e.Argument(0), DumpProcess)
            Thread.Sleep(3000)
            If myProcess.Start() Then
                Invoke(DownloadListAddOrAttachItem, New Object() {Nothing, Nothing, myProcess.Id, myProcess.GetTitle(), DownloadListViewItem.DownloadState.Resuming, Nothing})
                myProcess.BeginErrorReadLine()
                Return
            End If
        Else
            e.Result = e.Argument(1)
            Dim qsid As String = CStr(e.Argument(0))
            context.Item = DirectCast(e.Argument(1), ChannelListItem)
            Dim userRequested As Boolean = False
            Try
                userRequested = CBool(e.Argument(3))
            Catch
            End Try
            Dim created As Date = context.Item.Created2()
            Dim httpuri As String = Nothing
            Dim drmuri As String = Nothing
            Dim metadataurl As String = Nothing
            Dim tracklang As String = Nothing
            Dim selectedsegments As New Dictionary(Of String, Integer)
            Dim downloadadd As Functions.DownloadMode = DirectCast(e.Argument(2), Functions.DownloadMode)
            If TypeOf sender Is DownloadRowControl Then
                autodubd = DirectCast(sender, DownloadRowControl).GetAutoDub()
            End If
            getUrls(context.Item, CInt(qsid), httpuri, drmuri, metadataurl, tracklang, selectedsegments, CInt(downloadadd), userRequested, autodubd)
            If (String.IsNullOrEmpty(httpuri) AndAlso String.IsNullOrEmpty(drmuri) AndAlso String.IsNullOrEmpty(metadataurl)) OrElse downloadadd = 0 Then
                If autodubd Then
                    DirectCast(sender, DownloadRowControl).SetAutoDub(True)
                    Return
                End If
            Else
                Dim process As New ProcessStartInfo()
                Dim outputdirectory As String = Nothing
                context.Title = context.Item.Source2()
                If (context.Item.Length2() = 4UL Or context.Item.Length2() = 17UL) AndAlso Not String.IsNullOrEmpty(context.Item.Target2()) Then
                    context.Title = context.Item.Target2()
                ElseIf context.Item.Length2() = 32UL Then
                    context.Title = context.Title & "\" & context.Item.Genre2()
                End If
                Dim title As String = makeSanitizedOutputFilename(context.Title, context.Item.Genre2(), CInt(context.Item.Length2()), CInt(qsid), created, context.Item.Visible2(), True)
                Try
                    Directory.CreateDirectory(AppConfig.AppVersion)
                Catch ex As Exception
                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_folder_fail & " """ & AppConfig.AppVersion & """!" & Chr(13) & Chr(10) & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.[Error]})
                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                    Return
                End Try
                Dim provtemp As String = Functions.GetProviderName(AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)))
                Dim OutputSubdirectory As String = Nothing
                If AppConfig.IsPremium Then
                    OutputSubdirectory = provtemp
                End If
                If AppConfig.IsRegistered AndAlso AppConfig.LastMessage.Contains(CStr(Path.DirectorySeparatorChar)) Then
                    OutputSubdirectory = If(OutputSubdirectory Is Nothing, Path.GetDirectoryName(title), Path.Combine(OutputSubdirectory, Path.GetDirectoryName(title)))
                End If
                If AppConfig.IsHidden Then
                    Functions.MakeWebSubdirectories(OutputSubdirectory)
                    Functions.MakeWebSubdirectories(title)
                End If
                OutputSubdirectory = If(OutputSubdirectory Is Nothing, AppConfig.AppVersion, Path.Combine(AppConfig.AppVersion, OutputSubdirectory))
                Directory.CreateDirectory(OutputSubdirectory)
                outputdirectory = Path.Combine(OutputSubdirectory, Functions.ValidFileNamePart(Path.GetFileName(title)))
                If Not String.IsNullOrEmpty(httpuri) Then
                    'HTTP
                    If httpuri.StartsWith("http") Then
                        Dim responsecode As Integer = Integer.Parse(Functions.GetWebData(httpuri, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 30000, False, False, Nothing, Nothing))
                        If responsecode <> 200 Then
                            If downloadadd = Functions.DownloadMode.Download Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_fail, MessageBoxButtons.OK, MessageBoxIcon.[Error]})
                            Else
                                Invoke(ReloadCallback, New Object() {My.Resources.main_watching_fail, MessageBoxButtons.OK, MessageBoxIcon.[Error]})
                            End If
                            Invoke(_errorHandler, New Object() {context.Item, Nothing})
                            Return
                        End If
                    End If
                    If context.Item.Length2() = 12UL Then
                        outputdirectory &= Path.GetExtension(httpuri)
                    Else
                        outputdirectory &= ".ts"
                    End If
                    process.FileName = AppConfig.StoreFolderPath1
                    process.Arguments = "-url """ & httpuri & """"
                    If downloadadd = Functions.DownloadMode.WatchExternal Then
                        process.Arguments &= " -ignoreeof"
                    End If
                ElseIf Not String.IsNullOrEmpty(drmuri) Then
                    process.FileName = AppConfig.StoreFolderPath3
                    Dim key As String = Nothing
                    Dim isUserSelectedSite As Boolean = False
                    If drmuri.StartsWith("[") Then
                        isUserSelectedSite = True
                        key = drmuri.Split(CChar(","))(1)
                        drmuri = drmuri.Split(CChar(","))(2)
                    End If
                    Dim forcereconnect As Boolean = False
                    Dim RP As IPAddress = Nothing
                    If context.Item.Length2() = 101UL AndAlso drmuri(0) = "+" Then
                        drmuri = drmuri.Substring(1)
                        forcereconnect = True
                        RP = AddressHelper.ResolveAddress("gigyalogindomain")
                    End If
                    If context.Item.Length2() = 99UL Then
                        If downloadadd = Functions.DownloadMode.Download Then
                            outputdirectory &= ".ts"
                            Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                            If result = DownloadListViewItem.DownloadState.Terminated Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            End If
                            e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                New AppleHTTPLiveStreaming(drmuri, outputdirectory, Nothing, Nothing), context.Item, outputdirectory}
                            Return
                        ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                            Invoke(_errorHandler, New Object() {context.Item, Nothing})
                            Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                            Dim dumpexternaldash As New DumpProcess()
                            dumpexternaldash.SetDownloadState(True)
                            dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                            dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                            dumpexternaldash.StartInfo.UseShellExecute = False
                            dumpexternaldash.StartInfo.ErrorDialog = False
                            dumpexternaldash.StartInfo.CreateNoWindow = True
                            dumpexternaldash.StartInfo.RedirectStandardInput = True
                            dumpexternaldash.Start()
                            dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                            dumpexternaldash.StandardInput.AutoFlush = True
                            Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, Nothing)
                            FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                            Return
                        End If
                        Return
                    End If
                    If context.Item.Length2() = 1UL Or context.Item.Length2() = 10UL Or context.Item.Length2() = 11UL Or context.Item.Length2() = 20UL Or context.Item.Length2() = 68UL Or context.Item.Length2() = 48UL Then
                        If (New Uri(drmuri)).LocalPath.EndsWith(".ism/manifest") Then
                            If downloadadd = Functions.DownloadMode.Download Then
                                outputdirectory &= ".flv"
                                Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                If result = DownloadListViewItem.DownloadState.Terminated Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                End If
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming, _
                                    New AdobeHTTPDynamicStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), False, AppConfig.ServerName), context.Item, outputdirectory}
                                Return
                            ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                Dim dumpexternaldash As New DumpProcess()
                                dumpexternaldash.SetDownloadState(True)
                                dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                                dumpexternaldash.StartInfo.UseShellExecute = False
                                dumpexternaldash.StartInfo.ErrorDialog = False
                                dumpexternaldash.StartInfo.CreateNoWindow = True
                                dumpexternaldash.StartInfo.RedirectStandardInput = True
                                dumpexternaldash.Start()
                                dumpexternaldash.StandardInput.AutoFlush = True
                                dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                Dim FrancetelevisionsProvider As New AdobeHTTPDynamicStreaming(drmuri, AddressHelper.ResolveAddress("rtmpkey"), False, AppConfig.ServerName)
                                FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                Return
                            End If
                            Return
                        End If
                        If (New Uri(drmuri)).LocalPath.EndsWith(".m3u8") Then
                            If downloadadd = Functions.DownloadMode.Download Then
                                outputdirectory &= ".ts"
                                Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                If result = DownloadListViewItem.DownloadState.Terminated Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                End If
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                    New AppleHTTPLiveStreaming(drmuri, outputdirectory, Nothing, Nothing), context.Item, outputdirectory}
                                Return
                            ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                Dim dumpexternaldash As New DumpProcess()
                                dumpexternaldash.SetDownloadState(True)
                                dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                                dumpexternaldash.StartInfo.UseShellExecute = False
                                dumpexternaldash.StartInfo.ErrorDialog = False
                                dumpexternaldash.StartInfo.CreateNoWindow = True
                                dumpexternaldash.StartInfo.RedirectStandardInput = True
                                dumpexternaldash.Start()
                                dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                dumpexternaldash.StandardInput.AutoFlush = True
                                Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, Nothing)
                                FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                Return
                            End If
                            Return
                        End If
                    End If
                    If context.Item.Length2() = 2UL OrElse context.Item.Length2() = 3UL OrElse context.Item.Length2() = 5UL OrElse context.Item.Length2() = 14UL OrElse context.Item.Length2() = 19UL OrElse context.Item.Length2() = 51UL Then
                        Dim IsTheoplayer As Boolean
                        If downloadadd = Functions.DownloadMode.Download Then
                            If AppConfig.IsConnected Then
                                Try
                                    StreamProviders.FranceTelevisions.SetUsernameUNO(CInt(context.Item.Title2()), outputdirectory)
                                Catch
                                End Try
                            End If
                            IsTheoplayer = True
                            outputdirectory &= If(IsTheoplayer, ".ts", ".flv")
                            Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                            If result = DownloadListViewItem.DownloadState.Terminated Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            End If
                            If IsTheoplayer Then
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                    New AppleHTTPLiveStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), Nothing), context.Item, outputdirectory}
                                Return
                            Else
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming, _
                                    New AdobeHTTPDynamicStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), True, "total-recall"), context.Item, outputdirectory}
                                Return
                            End If
                        ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                            Invoke(_errorHandler, New Object() {context.Item, Nothing})
                            Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                            Dim dumpexternaldash As New DumpProcess()
                            dumpexternaldash.SetDownloadState(True)
                            dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                            dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                            dumpexternaldash.StartInfo.UseShellExecute = False
                            dumpexternaldash.StartInfo.ErrorDialog = False
                            dumpexternaldash.StartInfo.CreateNoWindow = True
                            dumpexternaldash.StartInfo.RedirectStandardInput = True
                            dumpexternaldash.Start()
                            dumpexternaldash.StandardInput.AutoFlush = True
                            dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                            Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, AddressHelper.ResolveAddress("rtmpkey"))
                            FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                            Return
                        End If
                        Return
                    End If
                    If (context.Item.Length2() = 6UL Or context.Item.Length2() = 9UL Or context.Item.Length2() = 22UL) AndAlso (New Uri(drmuri)).LocalPath.EndsWith(".m3u8") Then
                        If downloadadd = Functions.DownloadMode.Download Then
                            outputdirectory &= ".ts"
                            Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                            If result = DownloadListViewItem.DownloadState.Terminated Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            End If
                            e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                New AppleHTTPLiveStreaming(drmuri, outputdirectory, Nothing, Nothing), context.Item, outputdirectory}
                            Return
                        ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                            Invoke(_errorHandler, New Object() {context.Item, Nothing})
                            Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                            Dim dumpexternaldash As New DumpProcess()
                            dumpexternaldash.SetDownloadState(True)
                            dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                            dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                            dumpexternaldash.StartInfo.UseShellExecute = False
                            dumpexternaldash.StartInfo.ErrorDialog = False
                            dumpexternaldash.StartInfo.CreateNoWindow = True
                            dumpexternaldash.StartInfo.RedirectStandardInput = True
                            dumpexternaldash.Start()
                            dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                            dumpexternaldash.StandardInput.AutoFlush = True
                            Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, Nothing)
                            FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                            Return
                        End If
                        Return
                    End If
                    If context.Item.Length2() = 32UL Then
                        If downloadadd = Functions.DownloadMode.Download Then
                            outputdirectory &= ".ts"
                            Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                            If result = DownloadListViewItem.DownloadState.Terminated Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Return
                            End If
                            e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                New AppleHTTPLiveStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), Nothing), context.Item, outputdirectory}
                            Return
                        ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                            Invoke(_errorHandler, New Object() {context.Item, Nothing})
                            Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                            Dim dumpexternaldash As New DumpProcess()
                            dumpexternaldash.SetDownloadState(True)
                            dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                            dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, ".mp4")
                            dumpexternaldash.StartInfo.UseShellExecute = False
                            dumpexternaldash.StartInfo.ErrorDialog = False
                            dumpexternaldash.StartInfo.CreateNoWindow = True
                            dumpexternaldash.StartInfo.RedirectStandardInput = True
                            dumpexternaldash.Start()
                            dumpexternaldash.StandardInput.AutoFlush = True
                            dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                            Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, AddressHelper.ResolveAddress("rtmpkey"))
                            FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                            Return
                        End If
                        Return
                    End If
                    If context.Item.Length2() = 4UL Or context.Item.Length2() = 8UL Or context.Item.Length2() = 17UL Or (context.Item.Length2() = 16UL AndAlso Not (New Uri(drmuri)).LocalPath.EndsWith(".f4m")) Then
                        If (New Uri(drmuri)).LocalPath.EndsWith(".m3u8") Then
                            If downloadadd = Functions.DownloadMode.Download Then
                                outputdirectory &= ".ts"
                                Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                If result = DownloadListViewItem.DownloadState.Terminated Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                End If
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                    New AppleHTTPLiveStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), Nothing), context.Item, outputdirectory}
                                Return
                            ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                Dim dumpexternaldash As New DumpProcess()
                                dumpexternaldash.SetDownloadState(True)
                                dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                                dumpexternaldash.StartInfo.UseShellExecute = False
                                dumpexternaldash.StartInfo.ErrorDialog = False
                                dumpexternaldash.StartInfo.CreateNoWindow = True
                                dumpexternaldash.StartInfo.RedirectStandardInput = True
                                dumpexternaldash.Start()
                                dumpexternaldash.StandardInput.AutoFlush = True
                                dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, AddressHelper.ResolveAddress("rtmpkey"))
                                FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                Return
                            End If
                            Return
                        End If
                        If (New Uri(drmuri)).LocalPath.EndsWith(".ism/manifest") Then
                            If downloadadd = Functions.DownloadMode.Download Then
                                outputdirectory &= ".flv"
                                Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                If result = DownloadListViewItem.DownloadState.Terminated Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                End If
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming, _
                                    New AdobeHTTPDynamicStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), False, "total-recall"), context.Item, outputdirectory}
                                Return
                            ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                Dim dumpexternaldash As New DumpProcess()
                                dumpexternaldash.SetDownloadState(True)
                                dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, ".mp4")
                                dumpexternaldash.StartInfo.UseShellExecute = False
                                dumpexternaldash.StartInfo.ErrorDialog = False
                                dumpexternaldash.StartInfo.CreateNoWindow = True
                                dumpexternaldash.StartInfo.RedirectStandardInput = True
                                dumpexternaldash.Start()
                                dumpexternaldash.StandardInput.AutoFlush = True
                                dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                Dim FrancetelevisionsProvider As New AdobeHTTPDynamicStreaming(drmuri, AddressHelper.ResolveAddress("rtmpkey"), False, "total-recall")
                                FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                Return
                            End If
                            Return
                        End If
                    Else
                        If context.Item.Length2() = 102UL Then
                            If downloadadd = Functions.DownloadMode.Download Then
                                outputdirectory &= ".ts"
                                Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                If result = DownloadListViewItem.DownloadState.Terminated Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                End If
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                    New AppleHTTPLiveStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), Nothing), context.Item, outputdirectory}
                                Return
                            ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                Dim dumpexternaldash As New DumpProcess()
                                dumpexternaldash.SetDownloadState(True)
                                dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                                dumpexternaldash.StartInfo.UseShellExecute = False
                                dumpexternaldash.StartInfo.ErrorDialog = False
                                dumpexternaldash.StartInfo.CreateNoWindow = True
                                dumpexternaldash.StartInfo.RedirectStandardInput = True
                                dumpexternaldash.Start()
                                dumpexternaldash.StandardInput.AutoFlush = True
                                dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, AddressHelper.ResolveAddress("rtmpkey"))
                                FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                Return
                            End If
                            Return
                        End If
                        If context.Item.Length2() = 101UL Then
                            If (New Uri(drmuri)).LocalPath.EndsWith(".m3u8") Then
                                If downloadadd = Functions.DownloadMode.Download Then
                                    outputdirectory &= ".ts"
                                    Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                    If result = DownloadListViewItem.DownloadState.Terminated Then
                                        Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                        Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                        Return
                                    ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                        Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                        Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                        Return
                                    ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                        Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                        Return
                                    End If
                                    e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                        New AppleHTTPLiveStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("gigyalogindomain"), Nothing), context.Item, outputdirectory}
                                    Return
                                ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                    Dim dumpexternaldash As New DumpProcess()
                                    dumpexternaldash.SetDownloadState(True)
                                    dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                    dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                                    dumpexternaldash.StartInfo.UseShellExecute = False
                                    dumpexternaldash.StartInfo.ErrorDialog = False
                                    dumpexternaldash.StartInfo.CreateNoWindow = True
                                    dumpexternaldash.StartInfo.RedirectStandardInput = True
                                    dumpexternaldash.Start()
                                    dumpexternaldash.StandardInput.AutoFlush = True
                                    dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                    Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, AddressHelper.ResolveAddress("gigyalogindomain"))
                                    FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                    Return
                                End If
                                Return
                            End If
                            If downloadadd = Functions.DownloadMode.Download Then
                                outputdirectory &= ".flv"
                                Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                If result = DownloadListViewItem.DownloadState.Terminated Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                End If
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AdobeHTTPDynamicStreaming, _
                                    New AdobeHTTPDynamicStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("gigyalogindomain"), False, "total-recall"), context.Item, outputdirectory}
                                Return
                            ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                Dim dumpexternaldash As New DumpProcess()
                                dumpexternaldash.SetDownloadState(True)
                                dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, ".mp4")
                                dumpexternaldash.StartInfo.UseShellExecute = False
                                dumpexternaldash.StartInfo.ErrorDialog = False
                                dumpexternaldash.StartInfo.CreateNoWindow = True
                                dumpexternaldash.StartInfo.RedirectStandardInput = True
                                dumpexternaldash.Start()
                                dumpexternaldash.StandardInput.AutoFlush = True
                                dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                Dim FrancetelevisionsProvider As New AdobeHTTPDynamicStreaming(drmuri, AddressHelper.ResolveAddress("gigyalogindomain"), False, "total-recall")
                                FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                Return
                            End If
                            Return
                        End If
                        If (New Uri(drmuri)).LocalPath.EndsWith(".m3u8") Then
                            If downloadadd = Functions.DownloadMode.Download Then
                                outputdirectory &= ".ts"
                                Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                                If result = DownloadListViewItem.DownloadState.Terminated Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Downloading Then
                                    Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                ElseIf result = DownloadListViewItem.DownloadState.Paused Then
                                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                    Return
                                End If
                                e.Result = New List(Of Object) From {DownloadListViewItem.DownloaderKind.AppleHTTPLiveStreaming, _
                                    New AppleHTTPLiveStreaming(drmuri, outputdirectory, AddressHelper.ResolveAddress("rtmpkey"), Nothing), context.Item, outputdirectory}
                                Return
                            ElseIf downloadadd = Functions.DownloadMode.WatchExternal Then
                                Invoke(_errorHandler, New Object() {context.Item, Nothing})
                                Dim externalcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                                Dim dumpexternaldash As New DumpProcess()
                                dumpexternaldash.SetDownloadState(True)
                                dumpexternaldash.StartInfo.FileName = AppConfig.ApplicationLog.GetPlayer(externalcustominx).Executable()
                                dumpexternaldash.StartInfo.Arguments = AppConfig.ApplicationLog.GetPlayer(externalcustominx).GetFullDumpCommandLine(True, Nothing)
                                dumpexternaldash.StartInfo.UseShellExecute = False
                                dumpexternaldash.StartInfo.ErrorDialog = False
                                dumpexternaldash.StartInfo.CreateNoWindow = True
                                dumpexternaldash.StartInfo.RedirectStandardInput = True
                                dumpexternaldash.Start()
                                dumpexternaldash.StandardInput.AutoFlush = True
                                dumpexternaldash.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, dumpexternaldash}), Form))
                                Dim FrancetelevisionsProvider As New AppleHTTPLiveStreaming(drmuri, AddressHelper.ResolveAddress("rtmpkey"))
                                FrancetelevisionsProvider.StartWatching(dumpexternaldash, Me, context.Item.Identifier2(), True)
                                Return
                            End If
                            Return
                        End If
                        Dim responsecode As Integer = Integer.Parse(Functions.GetWebData(drmuri, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, True, 30000, False, False, RP, Nothing))
                        If responsecode <> 200 Then
                            If responsecode = 403 Or responsecode = 401 Then
                                Invoke(New SimpleCallback(Sub() Functions.ShowAgeRestrictionNotice(False)))
                            ElseIf downloadadd = Functions.DownloadMode.Download Then
                                Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_fail, MessageBoxButtons.OK, MessageBoxIcon.[Error]})
                            Else
                                Invoke(ReloadCallback, New Object() {My.Resources.main_watching_fail_rtmp, MessageBoxButtons.OK, MessageBoxIcon.[Error]})
                            End If
                            Invoke(_errorHandler, New Object() {context.Item, Nothing})
                            Return
                        End If
                        If isUserSelectedSite Then
                            outputdirectory = outputdirectory & "_" & key
                        Else
                            outputdirectory &= ".f4m"
                        End If
                        process.Arguments = """" & drmuri & """"
                        If downloadadd <> Functions.DownloadMode.WatchExternal Then
                            process.Arguments &= " -debug"
                        End If
                        process.Arguments &= " -rtmpvercustom """ & ProxySettings.GetProxyDescription() & """"
                        If forcereconnect Then
                            process.Arguments &= " -rtmpforcereconnect " & AddressHelper.ResolveAddress("gigyalogindomain").ToString()
                        End If
                    End If
                ElseIf Not String.IsNullOrEmpty(metadataurl) Then
                    process.FileName = AppConfig.StoreFolderPath2
                    outputdirectory &= ".flv"
                    Select Case context.Item.Length2()
                        Case 13
                            process.Arguments = Regex.Replace(metadataurl, "http://www\.mediacorp\.sg/.*gakb/toggle", " ", RegexOptions.IgnoreCase)
                        Case 15, 24
                            process.Arguments = Regex.Replace(metadataurl, "http://.*?\.mtv\.it/.*?/", " ")
                        Case 102
                            process.Arguments = "--play-stream """ & metadataurl.Replace("http://metadata.asx", " ") & """"
                        Case Else
                            process.Arguments = "--play-stream """ & metadataurl & """"
                    End Select
                    process.Arguments &= " --player-url " & CStr(AppConfig.RtmpPort)
                    If context.Item.Length2() = 13UL OrElse context.Item.Length2() = 18UL Then
                        process.Arguments &= " --play-timeout 4"
                    End If
                    If downloadadd = Functions.DownloadMode.Download Then
                        process.Arguments &= " -43 "
                    End If
                End If
                If downloadadd = Functions.DownloadMode.Download Then
                    Dim result As Object = Invoke(_progressHandler, New Object() {outputdirectory})
                    If result = DownloadListViewItem.DownloadState.Downloading Then
                        Invoke(ReloadCallback, New Object() {My.Resources.main_downloading_warning, Nothing, MessageBoxIcon.Asterisk})
                        process = Nothing
                        Invoke(_errorHandler, New Object() {context.Item, Nothing})
                        Return
                    End If
                    If result = DownloadListViewItem.DownloadState.Terminated AndAlso DialogResult.No = Invoke(ReloadCallback, New Object() {My.Resources.main_downloads_terminated_continue, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk}) Then
                        process = Nothing
                        Invoke(_errorHandler, New Object() {context.Item, Nothing})
                        Return
                    End If
                End If
                If Not String.IsNullOrEmpty(metadataurl) Then
                    If downloadadd = Functions.DownloadMode.Download Then
                        Invoke(DownloadListAddOrAttachItem, New Object() {context.Item.Length2(), context.Title, 0, outputdirectory, DownloadListViewItem.DownloadState.Initialize, context.Item})
                    End If
                    If selectedsegments.Count > 0 Then
                        process.Arguments &= " -L " & selectedsegments.ElementAt(0).Key & " -filesize " & CStr(selectedsegments.ElementAt(0).Value)
                    End If
                    Dim checkstdout As New DumpProcess()
                    With checkstdout.StartInfo
                        .FileName = AppConfig.StoreFolderPath2
                        .Arguments = process.Arguments & " --debug"
                        .CreateNoWindow = True
                        .ErrorDialog = False
                        .UseShellExecute = False
                        .RedirectStandardError = True
                    End With
                    checkstdout.Start()
                    Dim checkstdoutoutput As String = checkstdout.StandardError.ReadToEnd()
                    checkstdout.WaitForExit()
                    checkstdout.Dispose()
                    If Not checkstdoutoutput.Contains("Download complete") Then
                        Dim report As New ErrorReport(Nothing)
                        If downloadadd = Functions.DownloadMode.Download Then
                            Invoke(DownloadListAddOrAttachItem, New Object() {context.Item.Length2(), Nothing, 0, outputdirectory, DownloadListViewItem.DownloadState.ConnectionFailed, context.Item})
                        End If
                        report.Details = Nothing
                        For Each match As Match In Regex.Matches(checkstdoutoutput, "Error:(.*)")
                            If Not match.Groups(1).Value.Contains("illegal conversion between") Then
                                report.Details = report.Details & match.Groups(1).Value.Trim() & ". "
                            End If
                        Next
                        report.Message = """" & Chr(160) & context.Title & Chr(160) & """ " & My.Resources.main_downloads_fail_playback & " " & CStr(context.Item.Created2())
                        If Not String.IsNullOrEmpty(report.Details) AndAlso report.Details.Contains("without duration") Then
                            If context.Item.Length2() = 6UL OrElse context.Item.Length2() = 9UL OrElse context.Item.Length2() = 22UL Then
                                report.Message = report.Message & "_" & New String(CChar(Environment.NewLine), 2) & My.Resources.main_downloads_fail_playback_reason_duration
                                report.Details = Nothing
                                GoTo middleofmesssage
                            End If
                        End If
                        If (Not String.IsNullOrEmpty(report.Details) AndAlso report.Details.Contains("Cannot decrypt file")) OrElse (Not String.IsNullOrEmpty(report.Details) AndAlso report.Details.Contains("RTMP_ReadPacket, failed to read RTMP packet header") AndAlso context.Item.Length2() = 7UL) Then
                            report.Message = report.Message & "_" & New String(CChar(Environment.NewLine), 2) & My.Resources.main_downloads_fail_playback_reason_drm
                            report.Details = Nothing
                        Else
                            report.Message = report.Message & ": " & New String(CChar(Environment.NewLine), 2) & AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)) & " " & My.Resources.main_downloads_fail_playback_reason_hosting
                        End If
middleofmesssage:
                        Try
                            Invoke(New SimpleCallback(AddressOf report.ShowReport))
                        Catch
                            Invoke(ReloadCallback, New Object() {report.Message & " " & report.Details, Nothing, MessageBoxIcon.[Error]})
                        End Try
                        Invoke(_errorHandler, New Object() {context.Item, Nothing})
                        Return
                    End If
                End If
                process.CreateNoWindow = True
                process.ErrorDialog = False
                process.UseShellExecute = False

                If downloadadd = Functions.DownloadMode.Download Then
                    process.WorkingDirectory = OutputSubdirectory
                    process.Arguments &= " -o """ & Path.GetFileName(outputdirectory) & """"
                    process.RedirectStandardOutput = True
                    process.RedirectStandardError = True
                    Dim p As New DumpProcess()
                    AddHandler p.ErrorDataReceived, AddressOf externalDumpExeErrorOutputHandler
                    AddHandler p.Exited, AddressOf externalDumpExeExitHandler
                    p.SetStreamProviderId(context.Item.Length2())
                    p.SetTitle(context.Title)
                    p.SetOutputFile(outputdirectory)
                    p.StartInfo = process
                    p.EnableRaisingEvents = True
                    p.Start()
                    Invoke(DownloadListAddOrAttachItem, New Object() {context.Item.Length2(), context.Title, p.Id, outputdirectory, DownloadListViewItem.DownloadState.Downloading, context.Item})
                    Functions.NumberOfRunningDownloads.Add()
                    p.BeginErrorReadLine()
                    Return
                ElseIf downloadadd = Functions.DownloadMode.Watch OrElse downloadadd = Functions.DownloadMode.WatchExternal Then
                    Dim watchprocess As New DumpProcess()
                    Dim watchcustominx As Integer = CType(sender, DownloadRowControl).GetExternalCustom()
                    If context.Item.Length2() = 48UL AndAlso drmuri.EndsWith(".flv") Then
                        process.FileName = """" & AppConfig.ApplicationLog.GetPlayer(watchcustominx).Executable() & """"
                        process.Arguments = AppConfig.ApplicationLog.GetPlayer(watchcustominx).GetCommandLine()
                        process.Arguments &= """" & Path.ChangeExtension(drmuri, ".avi") & """"
                    Else
                        ' PowerShell reads this line as a script. In the tool's arguments, which hold the
                        ' stream's address, each character that PowerShell would act on is escaped with a
                        ' backtick, so it stays text whether it stands inside quotes or not.
                        process.Arguments = "& " & process.FileName & Chr(160) & Chr(165) & " " & Regex.Replace(process.Arguments, "[`$;&|(){}@<>,'#\r\n\u2018\u2019\u201A\u201B\u201C\u201D\u201E]", "`$0") & Chr(160) & Chr(168) & AppConfig.ApplicationLog.GetPlayer(watchcustominx).GetCommandLine()
                        watchprocess.SetPlayerTitle(AppConfig.ApplicationLog.GetPlayer(watchcustominx).GetTitle())
                        process.FileName = "powershell"
                    End If
                    watchprocess.SetStreamProviderId(context.Item.Length2())
                    watchprocess.SetTitle(context.Title)
                    watchprocess.StartInfo = process
                    watchprocess.EnableRaisingEvents = True
                    watchprocess.Start()
                    Invoke(_errorHandler, New Object() {context.Item, Nothing})
                    If context.Item.Length2() <> 48UL OrElse Not drmuri.EndsWith(".flv") Then
                        watchprocess.SetOwnerForm(DirectCast(Invoke(_closeHandler, New Object() {AppData.ChannelLabels(CInt(context.Item.Length2() - 1UL)), context.Title, watchprocess}), Form))
                    End If
                End If
            End If
        End If
    End Sub

End Class
