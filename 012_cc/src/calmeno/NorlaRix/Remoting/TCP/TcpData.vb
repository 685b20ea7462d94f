' Serializable named value item. The first constructor names the item after its type; the second
' gives it a free name and marks it UserData. Neither sets ValueType or Values.
Namespace cc.NorlaRix.Remoting.TCP
<Serializable()> _
Public Class TcpData
    Public Name As String
    Public Type As TcpDataTypes
    Public ValueType As String
    Public Value As Object
    Public Values As NorlaRix.Data.Bag
    Public Sub New(ByVal Type As TcpDataTypes, ByVal Value As Object)
        Me.Type = Type
        Name = Type.ToString
        Me.Value = Value
    End Sub
    Public Sub New(ByVal Name As String, ByVal Value As Object)
        Me.Name = Name
        Type = TcpDataTypes.UserData
        Me.Value = Value
    End Sub
End Class
End Namespace
