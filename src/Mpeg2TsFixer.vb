Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Repairs an MPEG-2 transport stream by rewriting it with the fixing program, which drops
''' corrupt packets and fills in missing timestamps, and reports through the worker.
''' </summary>
Public NotInheritable Class Mpeg2TsFixer

    ''' <summary>
    ''' The fixing program, found on the PATH (Functions.ejk tells whether it is there).
    ''' </summary>
    Friend Const FixerProgram As String = "ffmpeg"

    Private ReadOnly filePath As String
    Private ReadOnly fixedPath As String
    Private ReadOnly worker As BackgroundWorker
    Private isFixed As Boolean

    Public Sub New(ByVal filePath As String, ByVal worker As BackgroundWorker)
        Me.filePath = filePath
        Me.fixedPath = filePath & ".tmp"
        Me.worker = worker
    End Sub

    ''' <summary>
    ''' With fix, writes the repaired stream to a file beside the source; with replace, puts the
    ''' repaired file in the source's place. True when every step asked for succeeded.
    ''' </summary>
    Public Function ate(Optional ByVal fix As Boolean = False, Optional ByVal replace As Boolean = False) As Boolean
        If fix Then
            Me.worker.ReportProgress(-1)
            Me.isFixed = Mpeg4Fixer.Run(FixerProgram, "-fflags +genpts+discardcorrupt", Me.filePath, "-map 0 -ignore_unknown -c copy -f mpegts", Me.fixedPath, TimeSpan.Zero, Me.worker)
            If Not Me.isFixed AndAlso File.Exists(Me.fixedPath) Then File.Delete(Me.fixedPath)
        End If
        If replace AndAlso Me.isFixed Then
            File.Delete(Me.filePath)
            File.Move(Me.fixedPath, Me.filePath)
            Me.isFixed = False
            Return True
        End If
        Return Me.isFixed
    End Function

End Class
