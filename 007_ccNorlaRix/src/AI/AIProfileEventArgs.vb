' Event argument types that pass an AIProfile to handlers. The Before variant adds a public Cancel
' field that a handler can set for the raising code to read.
Namespace AI
    Public Class AIProfileEventArgs
        Inherits EventArgs
        Public ReadOnly AIProfile As AIProfile
        Public Sub New(AIProfile As AIProfile)
            Me.AIProfile = AIProfile
        End Sub
    End Class
    Public Class AIProfileBeforeEventArgs
        Inherits AIProfileEventArgs
        Public Cancel As Boolean
        Public Sub New(AIProfile As AIProfile)
            MyBase.New(AIProfile)
        End Sub
    End Class
End Namespace
