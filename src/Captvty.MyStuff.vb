''' <summary>
''' Downloads one URL to a file on a BackgroundWorker thread and reports progress about once a
''' second as a per-mille value plus the progressInfo array. The constructor makes its own request
''' and reads the first 1024 bytes to derive totalSize. Each DownloadFile call then opens a second
''' connection for the body. DownloadFile and CancelDownload coordinate through the worker's
''' CancellationPending flag and cancelledEvent, which the loop sets when it stops for a
''' cancellation.
''' </summary>
Public NotInheritable Class FileDownloader
    Private url As String
    Private filePath As String
    Private totalSize As Long
    Private bytesDownloaded As Long
    Private lastBytesDownloaded As Long
    ''' <summary>
    ''' Seven slots passed to ReportProgress. This class fills only slot 3 (bytes so far), slot 4
    ''' (speed), slot 5 (time left) and slot 6 (total size); slots 0 to 2 are never set here.
    ''' </summary>
    Private progressInfo As String() = New String(6) {}
    ''' <summary>
    ''' Nothing here resets the event, so once it is set, every later Wait on it returns at once.
    ''' </summary>
    Private cancelledEvent As System.Threading.ManualResetEventSlim = New System.Threading.ManualResetEventSlim(False)

    Public Sub New(sourceUrl As String, targetPath As String)
        url = sourceUrl
        ' GetTotalSize reads url, so url must be assigned before this call. It returns 0 when the
        ' size cannot be found.
        totalSize = GetTotalSize()
        progressInfo(6) = Captvty.Functions.cgs(totalSize)
        filePath = targetPath
    End Sub

    Public Function DownloadFile(worker As System.ComponentModel.BackgroundWorker) As Captvty.DownloadListViewItem.DownloadState
        Dim watch As New System.Diagnostics.Stopwatch()
        watch.Start()
        Dim result As Captvty.DownloadListViewItem.DownloadState = Captvty.DownloadListViewItem.DownloadState.Terminated
        bytesDownloaded = 0L
        lastBytesDownloaded = 0L

        Dim responseStream As System.IO.Stream = Nothing
        Dim fileStream As System.IO.Stream = Nothing

        Dim response As System.Net.WebResponse = Nothing

        Try
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)
            If request IsNot Nothing Then

                response = request.GetResponse()
                If response IsNot Nothing Then

                    responseStream = response.GetResponseStream()

                    fileStream = System.IO.File.Create(filePath)

                    Dim buffer As Byte() = New Byte(1023) {}

                    Dim bytesRead As Integer

                    Do
                        ' Cancellation is checked before each read, so at most one more 1024-byte
                        ' block is fetched after CancelAsync. The partial file stays on disk.
                        If worker.CancellationPending Then
                            fileStream.Close()
                            cancelledEvent.Set()
                            result = Captvty.DownloadListViewItem.DownloadState.Cancelled
                            Exit Do
                        End If

                        bytesRead = responseStream.Read(buffer, 0, buffer.Length)
                        ' The final Read returns 0. Writing zero bytes is harmless, and the bottom
                        ' test then ends the loop.
                        fileStream.Write(buffer, 0, bytesRead)
                        bytesDownloaded += bytesRead

                        progressInfo(3) = Captvty.Functions.cgs(bytesDownloaded)

                        Dim speed As UInteger = 0UI
                        If watch.ElapsedMilliseconds >= 1000L Then

                            ' The speed is the bytes received since the last report divided by the
                            ' elapsed seconds. For example, 3,000,000 bytes over 1,500 ms gives
                            ' 2,000,000 bytes per second.
                            speed = CUInt((bytesDownloaded - lastBytesDownloaded) / (watch.ElapsedMilliseconds / 1000.0))
                            progressInfo(4) = Captvty.Functions.cgs(CLng(speed)) & StringTable.aug(-352567617)

                            If speed > 0L Then

                                Dim remaining As System.TimeSpan = System.TimeSpan.FromSeconds(CDbl(totalSize - bytesDownloaded) / CDbl(speed))
                                ' With totalSize 0 (unknown) or already passed, the remainder is
                                ' negative, and a fixed text replaces the estimate.
                                If remaining.TotalMilliseconds < 0.0 Then
                                    progressInfo(5) = StringTable.aug(-352567644)
                                Else
                                    ' Hours are shown only when nonzero. TimeSpan.Hours is the 0
                                    ' to 23 component, so whole days do not appear.
                                    progressInfo(5) = CStr(IIf(remaining.Hours > 0, CStr(remaining.Hours) & StringTable.aug(-352567664), String.Empty) & remaining.Minutes.ToString(StringTable.aug(-352567656)) & StringTable.aug(-352567664) & remaining.Seconds.ToString(StringTable.aug(-352567656)))
                                End If
                            End If
                            ' Progress is in thousandths: 250,000 of 1,000,000 bytes gives 250,
                            ' and an unknown total reports 1000. ReportProgress throws unless
                            ' WorkerReportsProgress is set, which ends the download as Failed.
                            worker.ReportProgress(If(totalSize > 0L, CInt(bytesDownloaded * 1000L / CDbl(totalSize)), 1000), progressInfo)
                            lastBytesDownloaded = bytesDownloaded
                            ' Restarting the stopwatch makes the next speed sample cover only the
                            ' interval since this report.
                            watch.Restart()
                        End If
                    Loop While bytesRead > 0

                End If
            End If
        Catch ex As System.Exception
            result = Captvty.DownloadListViewItem.DownloadState.Failed

        Finally
            If response IsNot Nothing Then
                response.Close()
            End If
            If responseStream IsNot Nothing Then
                responseStream.Close()
            End If
            ' After a cancellation the loop has already closed fileStream; closing it again has no
            ' effect.
            If fileStream IsNot Nothing Then
                fileStream.Close()
            End If
        End Try
        Return result
    End Function

    Public Sub CancelDownload(worker As System.ComponentModel.BackgroundWorker, waitForStop As Boolean)
        worker.CancelAsync()
        If waitForStop Then
            ' Waits at most 5 seconds for the loop to notice CancellationPending and set the
            ' event. It returns after that time even if the loop has not stopped.
            cancelledEvent.Wait(5000)
        Else
            cancelledEvent.Set()
        End If
    End Sub

    Private Function GetTotalSize() As Long
        Dim header As Byte() = New Byte(1023) {}
        Dim headerText As String

        Dim durationBytes As Byte() = New Byte(7) {}

        Dim response As System.Net.WebResponse
        Try
            response = System.Net.WebRequest.Create(url).GetResponse()
            Dim bytesRead As Integer

            Using stream As System.IO.Stream = response.GetResponseStream()
                Dim offset As UInteger = 0

                While offset < header.Length
                    bytesRead = stream.Read(header, CInt(offset), CInt(header.Length - offset))

                    ' A stream shorter than 1024 bytes ends here. The exception is caught below,
                    ' and the method returns 0.
                    If bytesRead = 0 Then
                        stream.Dispose()
                        response.Close()

                        Throw New System.Exception()
                    End If

                    offset = CUInt(offset + bytesRead)
                End While
            End Using

            response.Close()

        Catch ex As System.Exception
            Return 0L
        End Try

        ' ASCII decoding maps each byte to exactly one character, so a character index in
        ' headerText is also a byte offset into header.
        headerText = System.Text.Encoding.ASCII.GetString(header)

        Using headerStream As New System.IO.MemoryStream(header)
            ' If the marker is absent, IndexOf gives -1 and the total size is unknown.
            Dim markerIndex As Integer = headerText.IndexOf(StringTable.aug(-352567584))
            If markerIndex < 0 Then
                Return 0L
            End If
            ' The 8 bytes start 9 bytes past the marker's first character. If fewer than 8 remain
            ' in the buffer, Read returns fewer and the rest of durationBytes stays zero.
            headerStream.Seek(markerIndex + 9, System.IO.SeekOrigin.Begin)
            headerStream.Read(durationBytes, 0, 8)

            ' Reversing treats the stored value as big-endian for BitConverter on a little-endian
            ' machine. For example, 40 59 00 00 00 00 00 00 reads as 100.0 and is returned as 100.
            System.Array.Reverse(durationBytes)
        End Using

        Return CLng(System.BitConverter.ToDouble(durationBytes, 0))
    End Function
End Class
