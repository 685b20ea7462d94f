Namespace cc.NorlaRix.Remoting.TCP
  ''' <summary>
  ''' The application server that a TcpService publishes: the session hub of ApplicationServer
  ''' that also answers the broadcast clients (ITcpBCServer) through the service's Broadcaster.
  ''' </summary>
  Public Class TcpApplicationServer
    Inherits ApplicationServer
    Implements ITcpBCServer

    ''' <summary>
    ''' The Broadcaster that the service publishes beside this server, Nothing without broadcasts.
    ''' </summary>
    Public Broadcaster As IBroadcaster

    Private Function BCLogin(ByVal Identity As Identity) As Message Implements ITcpBCServer.Login
      Dim Result As TcpResult = Login(Identity)
      If TypeOf Result.ReturnObject Is Message Then Return CType(Result.ReturnObject, Message)
      Return New Message(Identity, MessageTypes.Message, Result.Type.ToString)
    End Function

    Private Sub BCLogout(ByVal Name As String) Implements ITcpBCServer.Logout
      Logout(Name)
    End Sub

    Private ReadOnly Property BCIdentities() As Identities Implements ITcpBCServer.Identities
      Get
        Return Identities
      End Get
    End Property

    Private Function BCGetDatas(ByVal Name As String) As TcpDatas Implements ITcpBCServer.GetDatas
      Return GetDatas(Name)
    End Function

    Private Sub BCSetData(ByVal Value As TcpData) Implements ITcpBCServer.SetData
      SetData(Value)
    End Sub

    Private Sub BCSetData(ByVal Names As IdentityNames, ByVal Value As TcpData) Implements ITcpBCServer.SetData
      SetData(Names, Value)
    End Sub

    Private Sub BCSetDatas(ByVal Value As TcpDatas) Implements ITcpBCServer.SetDatas
      SetDatas(Value)
    End Sub

    Private Sub BCSetDatas(ByVal Names As IdentityNames, ByVal Value As TcpDatas) Implements ITcpBCServer.SetDatas
      SetDatas(Names, Value)
    End Sub

    Private mBCEventWrapper As BroadcastEventWrapper
    ''' <summary>
    ''' The wrapper of the client that said Hello last.
    ''' </summary>
    Public Property BCEventWrapper() As BroadcastEventWrapper Implements ITcpBCServer.BCEventWrapper
      Get
        Return mBCEventWrapper
      End Get
      Set(ByVal Value As BroadcastEventWrapper)
        mBCEventWrapper = Value
      End Set
    End Property

    ''' <summary>
    ''' Answers a client's Hello with a Hello system broadcast addressed to its identity.
    ''' </summary>
    Public Function Hello(ByVal Identity As Identity) As Boolean Implements ITcpBCServer.Hello
      If Broadcaster Is Nothing Then Return False
      Dim Destinations As New Identities(Me)
      Destinations.Add(Identity)
      Log("Hello", Identity.Text)
      Broadcaster.SendBroadcastMessage(New BroadcastEventArgs(BroadcastEventIds.System, New BroadcastSystemArgs(BCSystemArgTypes.Hello, Identity)), Destinations)
      Return True
    End Function

    ''' <summary>
    ''' The heartbeat of a connected broadcast client: the server is there.
    ''' </summary>
    Public Function Hello(ByVal Name As String) As Boolean Implements ITcpBCServer.Hello
      Return True
    End Function

  End Class
End Namespace
