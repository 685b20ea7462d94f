' Event data that copies a TextValue's name and text when built, so handlers still see those
' values if the entry changes later. The Before variant adds a Cancel flag that handlers can set.
Namespace NorlaRix.Text
Public Class TextValueEventArgs : Inherits System.EventArgs

    Public ReadOnly Value As TextValue
    Public ReadOnly Name As String
    Public ReadOnly Text As String


    Public Sub New(ByVal Value As TextValue)
        Me.Value = Value
        If Value IsNot Nothing Then
            Name = Value.Name
            Text = Value.Text
        End If
    End Sub

End Class

Public Class TextValueBeforeEventArgs : Inherits TextValueEventArgs

    Public Cancel As Boolean

    Public Sub New(ByVal Value As TextValue)
        MyBase.New(Value)
    End Sub

End Class
End Namespace
