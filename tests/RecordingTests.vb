Imports Captvty

<Collection("Working folder"), WindowsFormsContext>
Public Class RecordingTests
    Inherits WindowTest

    <Fact>
    Public Sub TheScheduleDialogPadsTheProgrammesTimes()
        Dim begin As New Date(2027, 5, 4, 20, 50, 0)
        Using form As New RecordingScheduleForm("The film", begin, begin.AddMinutes(95))
            form.Show()
            form.ChkPrePadding.Checked = True
            form.NudPrePadding.Value = 10
            form.ChkPostPadding.Checked = True
            form.NudPostPadding.Value = 15
            Assert.True(form.IsScheduled())
            Assert.Equal(begin.AddMinutes(-10), form.ComputeRecordStart().Value)
            Assert.Equal(begin.AddMinutes(110), form.ComputeRecordEnd().Value)
        End Using
    End Sub

    <Fact>
    Public Sub ARecordingStartsWritesItsFileStopsAndShowsInTheRecordingsTab()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim oldFolder As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Process.Start("sh", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "link-tools.sh") & """").WaitForExit()
        Dim stream As String = Path.Combine(folder, "live.ts")
        Process.Start(New ProcessStartInfo("ffmpeg", "-nostdin -v error -f lavfi -i testsrc=duration=2:size=160x120:rate=10 -c:v mpeg2video """ & stream & """") With {.UseShellExecute = False}).WaitForExit()
        Dim window As Main = Captvty.My.MyProject.Forms.Main
        Using server As New LocalServer()
            server.Files("live.ts") = IO.File.ReadAllBytes(stream)
            Try
                window.Show()
                AppConfig.AppVersion = Path.Combine(folder, "recordings")
                Directory.CreateDirectory(AppConfig.AppVersion)
                Dim confirm As New Timer With {.Interval = 300}
                AddHandler confirm.Tick, Sub()
                                             Dim form As RecordingScheduleForm = Application.OpenForms.OfType(Of RecordingScheduleForm)().FirstOrDefault()
                                             If form Is Nothing Then Return
                                             confirm.Stop()
                                             form.BtnOK.PerformClick()
                                         End Sub
                confirm.Start()
                Dim recorder As New ScheduledRecorder(New StreamSource(server.Address & "live.ts"), AppData.Channel.France2)
                recorder.Schedule("Live show", Nothing, Date.Now.AddMinutes(1))

                Dim state As Label = window.liveRecordsPanel.Controls.OfType(Of Label)().Last()
                Assert.False(window.noRecordsLabel.Visible)
                Assert.True(window.liveRecordsPanel.Controls.OfType(Of Label)().Any(Function(label) label.Text = "Live show"))
                Assert.True(ProgrammeListingTests.WaitFor(Function() state.Text = "Done", 90000), state.Text)
                Dim recorded As String = Directory.GetFiles(AppConfig.AppVersion).Single()
                Assert.StartsWith("Live show.", Path.GetFileName(recorded))
                Assert.True(New FileInfo(recorded).Length > 0)
            Finally
                window.Close()
                AppConfig.SetIsClosing(False)
                Environment.CurrentDirectory = oldFolder
            End Try
        End Using
    End Sub

End Class
