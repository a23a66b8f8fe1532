Imports Captvty

' The tests share one process's windows and settings, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainWindowTests
    Inherits WindowTest

    <Fact>
    Public Sub MainWindowOpensWithItsTabsAndChannelsAndANewOneRestoresItsPlacement()
        Dim first As Main = Captvty.My.MyProject.Forms.Main
        Try
            first.Show()
            Assert.Equal(6, first.mainTabControl.TabPages.Count)
            Assert.Contains(first.downloadsTab, first.mainTabControl.TabPages.Cast(Of TabPage))
            Assert.Equal(43, first.horizontalButtonsPanel.Controls.OfType(Of ChannelButton)().Count())
            Assert.Equal(AppData.Channel.TF1, first.tf1Button.Channel)
            first.Bounds = New Rectangle(40, 30, 900, 640)
            first.Close()
            Assert.True(AppConfig.GetIsClosing())

            Using second As New Main()
                Assert.Equal(FormStartPosition.Manual, second.StartPosition)
                Assert.Equal(New Rectangle(40, 30, 900, 640), New Rectangle(second.Location, second.Size))
            End Using
        Finally
            AppConfig.SetIsClosing(False)
        End Try
    End Sub

End Class
