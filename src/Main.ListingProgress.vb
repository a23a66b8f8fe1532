' Shows the progress and completion of a background DownloadWorker that fills the programs list,
' and lets the user stop it. Progress reports add items to the list. On completion, an empty
' result may offer a retry, which replaces _downloadWorker with a new worker wired to the same
' three handlers. The stop button signals the current worker both through CancelAsync and through
' its cancel event. SelectImageSource returns an image path taken either from the saved download
' preference or from a prompt, and may save the user's new preference to the settings file.
Imports System.ComponentModel

Partial Public Class Main
    Inherits Form

#Region "Fields: Private"
#End Region

#Region "Methods: Event Handlers"

#Region "Methods: Buttons"
    Private Sub HandleCancelClick(ByVal sender As Object, ByVal e As EventArgs) Handles stopProgramsButton.Click
        ' Any exception from either cancel call is swallowed, so focus still returns to the
        ' programs list.
        Try
            _downloadWorker.CancelAsync()
            _downloadWorker.GetCancelEvent().[Set]()
        Catch autoEx As Exception
            'Continue
        End Try
        GetProgramsList().Focus()
    End Sub
#End Region

#Region "Methods: Work Processor"
    Private Sub HandleProgressChanged(ByVal sender As DownloadWorker, ByVal e As ProgressChangedEventArgs)
        ' Once cancellation has been requested, later reports change nothing, not even the logo
        ' and image visibility.
        If Not sender.CancellationPending Then
            GetLogoPicture().Visible = False
            GetChannelImages().Visible = True

            ' Any report from a worker that is not the current one is dropped, so only the current
            ' worker's items are shown.
            If sender IsNot _downloadWorker Then
                Return
            End If
            ' UserState is either one ChannelListItem, added alone, or an object whose Count and
            ' items are resolved late-bound at run time. An empty collection adds nothing.
            If TypeOf e.UserState Is ChannelListItem Then
                GetProgramsList().Items.Add(e.UserState)
            ElseIf e.UserState.Count > 0 Then
                GetProgramsList().Items.AddRange(e.UserState)
            End If
        End If
    End Sub

    Private Sub HandleDownloadCompleted(ByVal sender As DownloadWorker, ByVal e As RunWorkerCompletedEventArgs)
        If Not e.Cancelled Then
            GetChannelImages().Visible = False
            ' The error dialog appears only when nothing was listed, the finishing worker is still
            ' the current one, it does not report itself handled, and the selected channel index
            ' is above 0.
            If GetProgramsList().Items.Count = 0 AndAlso sender Is _downloadWorker AndAlso Not sender.IsHandled() AndAlso AppData.SelectedChannelIndex > 0 Then
                Select Case AppData.SelectedChannelIndex
                    ' Index 68 shows a fixed hash error with no retry.
                    Case 68
                        MessageBox.Show(My.Resources.ErrorHash, Application.ProductName, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                        GetLogoPicture().Visible = False
                    Case Else
                        Dim result As DialogResult = DialogResult.None
                        ' GetChannelNumber is unsigned, and subtracting 1UL makes it a zero-based
                        ' index into ChannelLabels, so channel 3 reads ChannelLabels(2).
                        Dim ErrorText As String = CoreResources.Resources.ErrorReleaseSearch + _
                                                    AppData.ChannelLabels(CInt(sender.GetChannelNumber() - 1UL)) + _
                                                    My.Resources.ErrorTryAgain
                            result = MessageBox.Show(CoreResources.Resources.ErrorProblem & New String(CChar(Environment.NewLine), 2) & _
                                                     ErrorText, Application.ProductName, _
                                                     MessageBoxButtons.RetryCancel, MessageBoxIcon.Error)
                        If result = DialogResult.Retry Then
                            ' A retry makes a fresh worker with the same channel and start page,
                            ' marks it authorized, and hooks up the same handlers.
                            Dim tmpWorker As New DownloadWorker With {.WorkerReportsProgress = True, _
                                                                      .WorkerSupportsCancellation = True}
                            tmpWorker.SetChannelNumber(sender.GetChannelNumber())
                            tmpWorker.SetStartPage(sender.GetStartPage())
                            tmpWorker.SetAuthorized(True)
                            AddHandler tmpWorker.DoWork, AddressOf ProcessRequest
                            AddHandler tmpWorker.ProgressChanged, AddressOf HandleProgressChanged
                            AddHandler tmpWorker.RunWorkerCompleted, AddressOf HandleDownloadCompleted
                            ' The new worker is made current before RunWorkerAsync, so its first
                            ' report already passes the current-worker check and the old worker's
                            ' reports are dropped.
                            _downloadWorker = tmpWorker
                            tmpWorker.RunWorkerAsync()
                        Else
                            GetLogoPicture().Visible = False
                        End If
                End Select
            End If
        End If
    End Sub
#End Region

#End Region

#Region "Methods: Private"

    Private Function ShowMessage(ByVal messageText As String, ByVal buttons As MessageBoxButtons, ByVal messageIcon As MessageBoxIcon) As DialogResult
        ' The cursor is reset before the modal box, so it shows the default pointer while the user
        ' answers.
        Cursor = Cursors.Default
        Return MessageBox.Show(messageText, Application.ProductName, buttons, messageIcon)
    End Function

    Private Function SelectImageSource(ByVal defPath As String, ByVal imageSearch As Date, _
                                       ByVal results As List(Of ImageSource), ByVal Selected As ChannelListItem, _
                                       ByVal remResults As Boolean) As String
        Dim MessageText As String = Nothing
        Dim ImageResults As New SourceFilter With {.Tags = results}
        ' When remResults is false, a saved preference can decide without prompting. ImageQuality
        ' takes the first tag. DownloadSpeed uses Length2: 6 takes the first tag, 7 the last tag
        ' matching IsMatch, and anything else the last tag. Other preferences fall through to the
        ' prompt.
        If Not remResults Then
            Select Case AppConfig.DownloadPreference
                Case AppConfig.DownloadMode.ImageQuality : Return ImageResults.Tags(0).Path
                Case AppConfig.DownloadMode.DownloadSpeed
                    Select Case Selected.Length2()
                        Case 6 : Return ImageResults.Tags(0).Path
                        Case 7 : Return ImageResults.Tags.Where(AddressOf ImageResults.IsMatch).ToArray().Last().Path
                        Case Else : Return ImageResults.Tags.Last().Path
                    End Select
            End Select
        End If
        Dim choice As AppConfig.DownloadMode
        Dim chooseImage As New ImageResolver(Me, defPath, imageSearch, ImageResults.Tags, remResults)
        Try
            MessageText = chooseImage.ShowChoices()
            ' A true GetChoice maps to ImageQuality and false maps to Prompt.
            choice = CType(IIf(chooseImage.GetChoice(), _
                               AppConfig.DownloadMode.ImageQuality, AppConfig.DownloadMode.Prompt), _
                               AppConfig.DownloadMode)
        Finally
            ' The resolver is disposed in Finally, so it is released even if ShowChoices throws.
            CType(chooseImage, IDisposable).Dispose()
        End Try

        ' An empty answer means nothing was chosen. The item's ImageKey becomes "SetIcon" if it
        ' has a Parent2 and Nothing otherwise, and no preference is saved.
        If String.IsNullOrEmpty(MessageText) Then
            If Not Selected Is Nothing Then Selected.ImageKey = CStr(IIf( _
                                                           Not Selected.Parent2() Is Nothing, "SetIcon", Nothing _
                                                           ))
            Return Nothing
        End If
        If Not remResults Then
            AppConfig.DownloadPreference = choice
            ' A preference of 0 is written with a Nothing value, and any other preference as its
            ' number text.
            If AppConfig.DownloadPreference = 0 Then
                Functions.WriteSetting("Settings", "DownloadMode", _
                                       Nothing, AppConfig.SettingsFilePath)
            Else
                Functions.WriteSetting("Settings", "DownloadMode", _
                                       CStr(AppConfig.DownloadPreference), AppConfig.SettingsFilePath)
            End If
        End If

        Return MessageText
    End Function

#End Region
End Class
