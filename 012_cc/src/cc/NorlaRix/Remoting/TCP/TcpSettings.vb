Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Remoting.TCP
  ''' <summary>
  ''' Server name and port of a TCP connection, as TcpEditor and TcpForm edit them and a DataBox
  ''' keeps them.
  ''' </summary>
  <Serializable()>
  Public Class TcpSettings
    Implements ITcpSettings

    Private mServerName As String = ""
    Public Property ServerName() As String Implements ITcpSettings.ServerName
      Get
        Return mServerName
      End Get
      Set(ByVal Value As String)
        mServerName = Value
      End Set
    End Property

    Private mPortNumber As Integer
    Public Property PortNumber() As Integer Implements ITcpSettings.PortNumber
      Get
        Return mPortNumber
      End Get
      Set(ByVal Value As Integer)
        mPortNumber = Value
      End Set
    End Property

    Private mIsLogging As Boolean
    Public Property IsLogging() As Boolean Implements ITcpSettings.IsLogging
      Get
        Return mIsLogging
      End Get
      Set(ByVal Value As Boolean)
        mIsLogging = Value
      End Set
    End Property

    Private mIsServerMode As Boolean
    Public Property IsServerMode() As Boolean Implements ITcpSettings.IsServerMode
      Get
        Return mIsServerMode
      End Get
      Set(ByVal Value As Boolean)
        mIsServerMode = Value
      End Set
    End Property

    ''' <summary>
    ''' ConfigFailed without a server name or a valid port, else whether the server answers a ping.
    ''' </summary>
    Public Function TestConnection() As TcpConnectionStates Implements ITcpSettings.TestConnection
      If Not ServerName.Trim > "" OrElse PortNumber <= 0 OrElse PortNumber > 65535 Then
        Return TcpConnectionStates.ConfigFailed
      End If
      Try
        Using Ping As New System.Net.NetworkInformation.Ping
          If Ping.Send(ServerName.Trim, 3000).Status = System.Net.NetworkInformation.IPStatus.Success Then
            Return TcpConnectionStates.PingReady
          End If
        End Using
      Catch ex As Exception
      End Try
      Return TcpConnectionStates.PingFailed
    End Function

    Public Sub FromBox(ByVal Box As DataBox) Implements ITcpSettings.FromBox
      ServerName = Box.TextValue("ServerName")
      PortNumber = Box.IntegerValue("PortNumber")
      IsLogging = Box.BooleanValue("IsLogging")
      IsServerMode = Box.BooleanValue("IsServerMode")
    End Sub

    Public Function ToBox() As DataBox Implements ITcpSettings.ToBox
      Dim Box As New DataBox("TcpSettings")
      Box.TextValue("ServerName") = ServerName
      Box.IntegerValue("PortNumber") = PortNumber
      Box.BooleanValue("IsLogging") = IsLogging
      Box.BooleanValue("IsServerMode") = IsServerMode
      Return Box
    End Function

  End Class
End Namespace
