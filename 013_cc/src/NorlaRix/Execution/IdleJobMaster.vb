' Runs queued idle jobs one at a time once the application has been idle long enough. Jobs go into
' a collection that is built on demand and given this master. The scheduled next job arms a timer
' whose interval is that job's wait. Each tick checks the measured idle time before it removes and
' runs the job.
Imports System.Windows.Forms
Imports System.Management

Namespace NorlaRix.Execution
    Public Class IdleJobMaster

        Private mJobs As IdleJobCollection
        Public ReadOnly Property IdleJobs() As IdleJobCollection
            Get
                ' Created on first access, so Add and the tick handler work on the same
                ' collection.
                If mJobs Is Nothing Then mJobs = New IdleJobCollection(Me)
                Return mJobs
            End Get
        End Property
        Public Sub Add(ByVal IdleJob As IIdleJob)
            IdleJobs.Add(IdleJob)
        End Sub

        Private WithEvents Timer As New Timer

        Public Sub New()
            Call Application.BeginIdleMeasure()
        End Sub


        Private mNextJob As IIdleJob
        ''' <summary>
        ''' Scheduling a job arms the timer with its wait: 2.5 seconds gives 2500 ms, and Nothing
        ''' stops the timer.
        ''' </summary>
        Friend WriteOnly Property NextJob() As IIdleJob
            Set(ByVal Value As IIdleJob)
                mNextJob = Value
                If Value Is Nothing Then
                    Timer.Enabled = False
                Else
                    Timer.Interval = CInt(Value.WaitIdleSeconds * 1000)
                    Timer.Start()
                End If
            End Set
        End Property
        Public ReadOnly Property NextExecutionJob() As IIdleJob
            Get
                Return mNextJob
            End Get
        End Property


        ''' <summary>
        ''' The job runs only once the idle time has reached its wait, and until then the timer
        ''' keeps ticking. The slot is cleared and the job removed before Fill, and the timer stays
        ''' stopped during Fill, so no tick fires while the job runs.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
            If mNextJob Is Nothing Then Exit Sub
            Dim Job As IIdleJob = mNextJob

            If Application.IdleTime.Seconds >= Job.WaitIdleSeconds Then
                mNextJob = Nothing
                IdleJobs.Remove(Job)
                Timer.Stop()
                Job.Fill()
                Timer.Start()
            End If
        End Sub

    End Class

End Namespace
