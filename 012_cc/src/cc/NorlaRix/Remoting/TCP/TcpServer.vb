Namespace cc.NorlaRix.Remoting.TCP
  ''' <summary>
  ''' Base of the servers that TcpClient reaches over remoting: the connection flag that the client
  ''' writes and reads back, and the server's log.
  ''' </summary>
  Public MustInherit Class TcpServer
    Inherits MarshalByRefObject
    Implements ITcpServer

    Private mIsConnected As Boolean
    Public Property IsConnected() As Boolean Implements ITcpServer.IsConnected
      Get
        Return mIsConnected
      End Get
      Set(ByVal Value As Boolean)
        mIsConnected = Value
      End Set
    End Property

    Private mIsLogging As Boolean
    Public Property IsLogging() As Boolean Implements ITcpServer.IsLogging
      Get
        Return mIsLogging
      End Get
      Set(ByVal Value As Boolean)
        mIsLogging = Value
      End Set
    End Property

    Private mLogFile As Data.LogFile
    ''' <summary>
    ''' The application's log file unless one is set.
    ''' </summary>
    Public Property LogFile() As Data.LogFile
      Get
        If mLogFile Is Nothing Then mLogFile = cc.NorlaRix.Application.LogFile
        Return mLogFile
      End Get
      Set(ByVal Value As Data.LogFile)
        mLogFile = Value
      End Set
    End Property

    ''' <summary>
    ''' The application (domain and id) whose clients the server serves, as a client tells it.
    ''' </summary>
    Public Domain As String
    Public AppId As String

    Public Overridable Sub SetAppId(ByVal Domain As String, ByVal AppId As String) Implements ITcpServer.SetAppId
      Me.Domain = Domain
      Me.AppId = AppId
    End Sub

    Public Sub Log(ByVal Text As String, ByVal Value As String)
      If IsLogging Then LogFile.Log(Text, Value)
    End Sub

    ''' <summary>
    ''' The server lives as long as its host: no lease ends it.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
      Return Nothing
    End Function

  End Class
End Namespace
