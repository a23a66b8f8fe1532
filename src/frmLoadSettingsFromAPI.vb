''' <summary>
''' Holds the form open while a background worker stores two settings URLs in gVars, each built from
''' a fixed base plus a Base64-decoded path. When the worker finishes, the form closes itself, and
''' until then every close attempt is cancelled.
''' </summary>
Public Class frmLoadSettingsFromAPI

    Public Sub New()
        Me.Font = SystemFonts.MessageBoxFont

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Called after the base load, so the worker starts only once the form is loading.
        bwLoadAPISettings.RunWorkerAsync()
    End Sub

    Private Sub bwLoadAPISettings_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwLoadAPISettings.DoWork

        gVars.MainApplicationSettingsURL = "https://settings.example" & Base64.base64Decode("L0FwaS9TeXN0ZW0vU2V0dGluZy9NYWluQXBwbGljYXRpb25TZXR0aW5ncw==")
        gVars.MediaPlaybackSettingsURL = "https://settings.example" & Base64.base64Decode("L0FwaS9TeXN0ZW0vU2V0dGluZy9NZWRpYVBsYXliYWNrU2V0dGluZ3M=")

        Return

    End Sub

    Private Sub bwLoadAPISettings_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwLoadAPISettings.RunWorkerCompleted
        ' Must come before Close, or the cancel handler would stop this close too.
        RemoveHandler FormClosing, AddressOf frmLoadSettingsFromAPI_FormClosing
        Me.Close()
    End Sub

    Private Sub frmLoadSettingsFromAPI_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels every close, including the user's own, until the worker completes.
        e.Cancel = True
        Return
    End Sub
End Class
