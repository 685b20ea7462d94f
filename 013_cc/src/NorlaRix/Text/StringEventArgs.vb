Namespace NorlaRix.Text
Public Class StringEventArgs : Inherits System.EventArgs

    Public ReadOnly Value As String

    Public Sub New(ByVal Value As String)
        Me.Value = Value
    End Sub

End Class

Public Class StringBeforeEventArgs : Inherits StringEventArgs

    Public Cancel As Boolean

    Public Sub New(ByVal Value As String)
        MyBase.New(Value)
    End Sub

End Class
End Namespace
