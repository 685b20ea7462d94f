' Event data carrying the IWork an event concerns; the Before variant adds a Cancel flag a handler
' can set.
Namespace NorlaRix.Execution
    Public Class WorkEventArgs
        Inherits EventArgs

        Public ReadOnly Work As IWork

        Public Sub New(ByVal Work As IWork)
            Me.Work = Work
        End Sub

    End Class

    Public Class WorkBeforeEventArgs
        Inherits WorkEventArgs

        Public Cancel As Boolean

        Public Sub New(ByVal Work As IWork)
            MyBase.New(Work)
        End Sub
    End Class
End Namespace
