Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Writes a queued item as Matroska with the merging program: its own file, or the files of its
''' Tags one after another into its path. Reports the share done through the worker.
''' </summary>
Public NotInheritable Class Concatenator

    ''' <summary>
    ''' The merging program, found on the PATH.
    ''' </summary>
    Private Const MergerProgram As String = "mkvmerge"

    Private ReadOnly item As TranscodeListViewItem
    Private ReadOnly worker As BackgroundWorker
    Private outputPath As String
    Private errorDetail As String

    Public Sub New(ByVal item As TranscodeListViewItem, ByVal worker As BackgroundWorker)
        Me.item = item
        Me.worker = worker
    End Sub

    ''' <summary>
    ''' Runs the merging program and returns its exit code: 0 done, 1 done with warnings, 2 failed
    ''' (also when the program cannot start). With append the sources are joined one after
    ''' another; with allInOneFolder the output goes into allInOneFolderPath.
    ''' </summary>
    Public Function ass(ByVal append As Boolean, ByVal allInOneFolder As Boolean, ByVal allInOneFolderPath As String) As Integer
        Dim sources As List(Of String)
        If Me.item.Tags IsNot Nothing Then
            sources = Me.item.Tags
            Me.outputPath = Me.item.FilePath
        Else
            sources = New List(Of String) From {Me.item.FilePath}
            Me.outputPath = Path.ChangeExtension(Me.item.FilePath, StringTable.aug(-352573627))
        End If
        If allInOneFolder Then Me.outputPath = Path.Combine(allInOneFolderPath, Path.GetFileName(Me.outputPath))

        Dim psi As New ProcessStartInfo(MergerProgram)
        psi.Arguments = "--gui-mode -o """ & Me.outputPath & """ """ & String.Join(If(append, """ + """, """ """), sources) & """"
        psi.CreateNoWindow = True
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True

        Dim messages As New List(Of String), lastPercent As Integer = -1
        Using merger As New Process With {.StartInfo = psi}
            Try
                merger.Start()
            Catch ex As Win32Exception
                Me.errorDetail = ex.Message
                Return 2
            End Try

            Dim line As String = merger.StandardOutput.ReadLine()
            Do While line IsNot Nothing
                Dim m As Match = Regex.Match(line, "^#GUI#progress (\d+)%")
                If m.Success Then
                    Dim percent As Integer = Math.Min(99, CInt(m.Groups(1).Value))
                    If percent <> lastPercent Then
                        Me.worker.ReportProgress(percent)
                        lastPercent = percent
                    End If
                ElseIf line.StartsWith("#GUI#error ") OrElse line.StartsWith("#GUI#warning ") Then
                    messages.Add(line.Substring(line.IndexOf(" "c) + 1))
                End If
                line = merger.StandardOutput.ReadLine()
            Loop
            merger.WaitForExit()

            Me.errorDetail = String.Join(Environment.NewLine, messages)
            If merger.ExitCode < 2 Then
                Me.worker.ReportProgress(100)
            ElseIf File.Exists(Me.outputPath) Then
                File.Delete(Me.outputPath)
            End If
            Return merger.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' The output path of the last run.
    ''' </summary>
    Public Function ass() As String
        Return Me.outputPath
    End Function

    ''' <summary>
    ''' The errors and warnings of the last run.
    ''' </summary>
    Public Function ast() As String
        Return Me.errorDetail
    End Function

End Class
