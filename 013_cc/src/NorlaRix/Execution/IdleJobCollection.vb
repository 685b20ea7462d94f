Namespace NorlaRix.Execution
    ''' <summary>
    ''' The queued idle jobs of one IdleJobMaster. Each Add and Remove hands the first job of the
    ''' queue to the master as its next job, or Nothing once the queue is empty.
    ''' </summary>
    Public Class IdleJobCollection
        Inherits System.Collections.Generic.List(Of IIdleJob)

        Private ReadOnly Master As IdleJobMaster

        Public Sub New(ByVal Master As IdleJobMaster)
            Me.Master = Master
        End Sub

        Public Shadows Sub Add(ByVal IdleJob As IIdleJob)
            MyBase.Add(IdleJob)
            SetNextJob()
        End Sub

        Public Shadows Function Remove(ByVal IdleJob As IIdleJob) As Boolean
            Remove = MyBase.Remove(IdleJob)
            SetNextJob()
        End Function

        Private Sub SetNextJob()
            If Count > 0 Then Master.NextJob = Me(0) Else Master.NextJob = Nothing
        End Sub

    End Class
End Namespace
