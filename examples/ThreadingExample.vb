Imports cc.NorlaRix.Threading

''' <summary>003: a BackGroundTimer run by a BackGroundMaster; prints its events. Input: ticks [milliseconds].</summary>
Module ThreadingExample

    Function Run(Args As String()) As Integer
        Dim Ticks = If(Args.Length > 0, CInt(Args(0)), 5)
        Dim Interval = If(Args.Length > 1, CInt(Args(1)), 200)
        Dim Count = 0
        Dim Master As New BackGroundMaster
        AddHandler Master.Starting, Sub(s, e) Console.WriteLine("Starting")
        AddHandler Master.StateChanged, Sub(s, e)
                                            Count += 1
                                            Console.WriteLine("Tick " & Count)
                                        End Sub
        Master.Add(New BackGroundTimer(Interval))
        While Count < Ticks
            Threading.Thread.Sleep(10)
        End While
        Master.Quit()
        Console.WriteLine("Quit, jobs left: " & Master.Jobs.Count)
        Return 0
    End Function

End Module
