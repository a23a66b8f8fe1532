' Runs an external command-line program, whose path comes from AppConfig.StoreFolderPath5, against
' a stored path taken from a TranscodeListViewItem's FilePath or from the caller.
' RunToolOnDirectory creates the output directory first and returns False if that fails. It then
' runs the program hidden, with the output path and stored path wrapped in StringTable fragments
' as arguments. It reads all output before waiting, so a full output pipe cannot stall the child,
' and reports a nonzero exit code in a dialog with False.
Imports System.IO

''' <summary>
''' Represents a method of launching command line processes.
''' </summary>
Public NotInheritable Class ExternalToolRunner

    Private strAppPath As String

    ''' <summary>
    ''' Initializes a new instance of the ExternalToolRunner class given a Captvty.TranscodeListViewItem
    ''' </summary>
    Public Sub New(ByVal item As Captvty.TranscodeListViewItem)
        Me.strAppPath = item.FilePath
    End Sub

    Public Sub New(ByVal strAppPath As String)
        Me.strAppPath = strAppPath
    End Sub

    Public Function RunToolOnDirectory(ByVal outputFilePath As String) As Boolean
        Try
            Directory.CreateDirectory(outputFilePath)
        Catch
            Return False
        End Try

        Dim psi As New ProcessStartInfo(AppConfig.StoreFolderPath5)

        psi.Arguments = StringTable.aug(-352576373) & outputFilePath & StringTable.aug(-352576257) & Me.strAppPath & StringTable.aug(-352566937)
        psi.CreateNoWindow = True
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.StandardOutputEncoding = System.Text.Encoding.GetEncoding(850)

        Using myProcess As New Process With {.StartInfo = psi}
        myProcess.Start()

        Dim output As String = myProcess.StandardOutput.ReadToEnd
        myProcess.WaitForExit()

        If myProcess.ExitCode <> 0 Then
            ' The dialog shows a fixed message in place of the raw output when the output contains
            ' a given StringTable marker.
            MessageBox.Show(StringTable.aug(-352576283) & If(output.Contains(StringTable.aug(-352575682)), StringTable.aug(-352575579), StringTable.aug(-352575702) & output), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        End Using

        Return True
    End Function

End Class
