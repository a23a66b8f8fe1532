Imports System.Text
Imports Captvty

Public Class SettingsFileTests

    <Fact>
    Public Sub WrittenValuesReadBackAndMissingKeysGiveTheDefault()
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ini")
        Try
            Functions.cgs("Settings", "DownloadDir", "/tmp/videos", file)
            Functions.WriteIniValue("Players", "0", "vlc", file)
            Functions.cgs("Settings", "DownloadMode", "2", file)
            Functions.cgs("Settings", "DownloadDir", "/tmp/other", file)

            Dim buffer As New StringBuilder(30)
            Assert.Equal(10, Functions.cgs("Settings", "downloaddir", Nothing, buffer, buffer.Capacity, file))
            Assert.Equal("/tmp/other", buffer.ToString())
            Functions.cgs("Players", "0", Nothing, buffer, buffer.Capacity, file)
            Assert.Equal("vlc", buffer.ToString())
            Functions.cgs("Settings", "Missing", "fallback", buffer, buffer.Capacity, file)
            Assert.Equal("fallback", buffer.ToString())

            Functions.cgs("Settings", "DownloadDir", Nothing, file)
            Functions.cgs("Settings", "DownloadDir", "gone", buffer, buffer.Capacity, file)
            Assert.Equal("gone", buffer.ToString())
            Functions.cgs("Settings", "DownloadMode", Nothing, buffer, 2, file)
            Assert.Equal("2", buffer.ToString())
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
