' Event args that add a writable Cancel flag for handlers to set for the raiser.
Namespace cc.NorlaRix.Remoting.TCP
<Serializable()> _
Public Class TcpDatasBeforeEventArgs
    Inherits TcpDatasEventArgs
    Public Cancel As Boolean
    Sub New(ByVal TcpDatas As TcpDatas)
        MyBase.New(TcpDatas)
    End Sub
End Class
End Namespace
