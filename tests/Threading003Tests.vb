Imports System.Threading
Imports cc.NorlaRix.Threading

''' <summary>003: background work and its events.</summary>
Public Class Threading003Tests

    ''' <summary>A work item as a caller hands one in: reports Steps states, then ends.</summary>
    Class CountingWork
        Implements IBackGroundWork
        Public Event DoState As IBackGroundWork.DoStateEventHandler Implements IBackGroundWork.DoState
        Public Steps As Integer
        Public Failure As Exception
        Sub Start() Implements IBackGroundWork.Start
            For i = 1 To Steps
                RaiseEvent DoState(Me, New BackGroundWorkEventArgs(i) With {.PercentProgress = i * 10})
                Thread.Sleep(20)
            Next
            If Failure IsNot Nothing Then Throw Failure
        End Sub
        Function Quit() As Boolean Implements IBackGroundWork.Quit
            Return True
        End Function
    End Class

    Shared Function WaitUntil(Condition As Func(Of Boolean)) As Boolean
        Dim Limit = Now.AddSeconds(20)
        While Not Condition() AndAlso Now < Limit
            Thread.Sleep(20)
        End While
        Return Condition()
    End Function

    <Fact>
    Sub WorkRunsAndPassesItsStateOn()
        Dim Master As New BackGroundMaster
        Dim Events As New List(Of String)
        Dim Add = Sub(Text As String)
                      SyncLock Events
                          Events.Add(Text)
                      End SyncLock
                  End Sub
        AddHandler Master.Starting, Sub(s, e) Add("start")
        AddHandler Master.StateChanged, Sub(s, e) Add("state " & e.Args.ToString & " " & e.PercentProgress)
        AddHandler Master.Ended, Sub(s, e) Add("end")
        Dim Job = Master.Add(New CountingWork With {.Steps = 3})
        Assert.True(WaitUntil(Function() Events.Count = 5))
        ' Without a window's message loop the worker passes its reports on through the thread pool,
        ' so only the set of events is fixed, not their order.
        Assert.Equal({"end", "start", "state 1 10", "state 2 20", "state 3 30"}, Events.OrderBy(Function(x) x))
        Assert.Empty(Master.Jobs)
        Assert.Throws(Of Exception)(Sub() Job.Start())
    End Sub

    <Fact>
    Sub WorkThatThrowsEndsWithItsException()
        Dim Master As New BackGroundMaster
        Dim Failure As New InvalidOperationException("work failed")
        Dim Ended As BackGroundJobEventArgs = Nothing
        AddHandler Master.Ended, Sub(s, e) Ended = e
        Master.Add(New CountingWork With {.Steps = 1, .Failure = Failure})
        Assert.True(WaitUntil(Function() Ended IsNot Nothing))
        Assert.Same(Failure, Ended.Args)
        Assert.Empty(Master.Jobs)
    End Sub

    <Fact>
    Sub TimerTicksUntilCleared()
        Dim Master As New BackGroundMaster
        Dim Ticks = 0, Ended = False
        AddHandler Master.StateChanged, Sub(s, e) Interlocked.Increment(Ticks)
        AddHandler Master.Ended, Sub(s, e) Ended = True
        Master.Add(New BackGroundTimer(50))
        Assert.True(WaitUntil(Function() Ticks >= 3))
        Assert.Single(Master.Jobs)
        Master.Clear()
        Assert.Empty(Master.Jobs)
        Thread.Sleep(300)
        Dim After = Ticks
        Thread.Sleep(300)
        Assert.Equal(After, Ticks)
        Assert.False(Ended)
    End Sub

End Class
