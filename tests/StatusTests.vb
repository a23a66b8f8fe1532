Imports System.ComponentModel
Imports System.Reflection
Imports Captvty

Public Class StatusTests
    Inherits WindowTest

    Private Shared Sub Complete(worker As BackgroundWorker, e As RunWorkerCompletedEventArgs)
        GetType(BackgroundWorker).GetMethod("OnRunWorkerCompleted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(worker, New Object() {e})
    End Sub

    <Fact>
    Public Sub ACheckShowsItsResultOrWhyItFailedInItsRow()
        Using window As New Main()
            Complete(window.tcp1935CheckWorker, New RunWorkerCompletedEventArgs("Open", Nothing, False))
            Dim row As DataGridViewRow = window.statusGridView.Rows.Cast(Of DataGridViewRow)().Single()
            Assert.Equal("Port 1935", row.Cells(0).Value)
            Assert.Equal("Open", row.Cells(1).Value)

            Complete(window.tcp1935CheckWorker, New RunWorkerCompletedEventArgs(Nothing, New Net.Sockets.SocketException(10061), False))
            Assert.Equal(1, window.statusGridView.Rows.Count)
            Assert.StartsWith("Failed: ", CStr(row.Cells(1).Value))
        End Using
    End Sub

End Class
