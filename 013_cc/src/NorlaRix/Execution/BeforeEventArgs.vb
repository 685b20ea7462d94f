' Event data with a public Cancel flag that a handler can set to stop an action.
Namespace NorlaRix.Execution
    Public Class BeforeEventArgs
        Inherits EventArgs

        Public Cancel As Boolean

    End Class

End Namespace
