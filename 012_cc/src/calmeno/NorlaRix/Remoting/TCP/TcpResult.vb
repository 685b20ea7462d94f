' Outcome object with a type, an optional reason, text, value, an arbitrary ReturnObject and
' nested child results. Only Reason and ReturnObject can change after construction.
Namespace cc.NorlaRix.Remoting.TCP
<Serializable()> Public Class TcpResult
#Region "Declare"
    Public ReadOnly Type As TcpResultTypes
    Public Reason As TcpResultReasons
    Public ReadOnly Text As String
    Public ReadOnly Value As String
    Public ReturnObject As Object
    Private mResults As TcpResults
    Public Sub New()
        ' The parameterless constructor means Ok; constructors that take no Reason leave it at the
        ' enum's default value.
        Type = TcpResultTypes.Ok
    End Sub
    Public Sub New(ByVal Type As TcpResultTypes, ByVal Text As String)
        Me.Type = Type
        Me.Text = Text
    End Sub
    Sub New(ByVal Type As TcpResultTypes, ByVal Reason As TcpResultReasons, ByVal Text As String)
        Me.Type = Type
        Me.Reason = Reason
        Me.Text = Text
    End Sub
    Public Sub New(ByVal Type As TcpResultTypes, ByVal Text As String, ByVal Value As String)
        Me.Type = Type
        Me.Text = Text
        Me.Value = Value
    End Sub

    Public ReadOnly Property Results As TcpResults
        Get
            ' Created on first read, so callers never get Nothing; an instance whose Results was
            ' never read keeps mResults as Nothing.
            If mResults Is Nothing Then mResults = New TcpResults
            Return mResults
        End Get
    End Property
#End Region

End Class

<Serializable()> Public Class TcpResults
    Inherits List(Of TcpResult)
    Public Sub New()

    End Sub
End Class
End Namespace
