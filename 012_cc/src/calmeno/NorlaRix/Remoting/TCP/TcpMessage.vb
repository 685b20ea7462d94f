' Message captures the owner's Name and Text as strings, plus the type, the text and the local
' time of construction; all of its fields are read-only. Messages is a list of them tied to one
' Identity that is fixed at construction.
Namespace cc.NorlaRix.Remoting.TCP
<Serializable()> _
Public Class Message
    Public ReadOnly OwnerName As String
    Public ReadOnly OwnerText As String
    Public ReadOnly Type As MessageTypes
    Public ReadOnly Time As Date
    Public ReadOnly Text As String
    Sub New(ByVal Owner As Identity, ByVal Type As MessageTypes, ByVal Text As String)
        OwnerName = Owner.Name
        OwnerText = Owner.Text
        Me.Type = Type
        Me.Text = Text
        Me.Time = Now
    End Sub

End Class

<Serializable()> _
Public Class Messages
    Inherits List(Of Message)
    Public ReadOnly Identity As Identity

    Sub New(ByVal Identity As Identity)
        Me.Identity = Identity
    End Sub
End Class
End Namespace
