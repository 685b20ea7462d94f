' A circular progress indicator that starts a background worker as soon as it is constructed and
' advances from 0 to 100 on its own. The worker reports each step, and ProgressChanged sets Value
' on the UI thread. Cancel stops the worker, and a cancelled run resets Value to 0, while an
' uncancelled run ends at 100.
Imports System.ComponentModel

Imports DevComponents.DotNetBar.Controls

Namespace Control
Friend Class DCCircularProgress
    Inherits CircularProgress

    Private Const MAX_VALUE = 100

    Private _bgWorker As BackgroundWorker = New BackgroundWorker

    Public Sub New()

        MyBase.Maximum = MAX_VALUE   ' The circular progress bar's maximum value

        AddHandler _bgWorker.DoWork, AddressOf bgWorker_DoWork
        AddHandler _bgWorker.ProgressChanged, AddressOf bgWorker_ProgressChanged
        AddHandler _bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunWorkerCompleted
        _bgWorker.WorkerReportsProgress = True
        _bgWorker.WorkerSupportsCancellation = True
        _bgWorker.RunWorkerAsync()
    End Sub

    ' Runs on a separate thread
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Highest

        ' The loop runs 101 steps with a sleep of MAX_VALUE milliseconds each, so a full run takes
        ' about 10.1 seconds. Cancellation is checked before each report.
        For i As Integer = 0 To MAX_VALUE
            If (worker.CancellationPending) Then
                e.Cancel = True
                Return
            Else
                worker.ReportProgress(i)
                System.Threading.Thread.Sleep(MAX_VALUE)
            End If
        Next
    End Sub

    ' Runs on the UI thread
    Private Sub bgWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        MyBase.Value = e.ProgressPercentage
    End Sub

    ' Runs on the UI thread
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

        If (e.Cancelled) Then
            MyBase.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' CancelAsync only requests a stop. The loop sees the request at its next step, and
    ''' RunWorkerCompleted then resets the value.
    ''' </summary>
    Public Sub Cancel()
        If _bgWorker.IsBusy Then _bgWorker.CancelAsync()
    End Sub
End Class
End Namespace
