' Connects to a license server through a TCP remoting client and exposes the remote LicenseServer
' once the client reports it. The constructor fills in the connection info and starts the
' connection on a background thread. Each StateChanged event stores the server from the event args
' and sets a flag. Server's getter polls on that flag for up to six seconds from the connection
' attempt, then returns whatever server is stored, possibly Nothing.
Option Strict On
Option Explicit On

Imports cc.NorlaRix

Public Class ServiceClient
    Public WithEvents TcpClient As Remoting.TCP.TcpClient
    Private TcpClientInfo As Remoting.TCP.TcpClientInfo

    Public Structure TcpLicenseServiceInfo
        Public TcpPort As Integer
        Public TcpURL As String
        Public TcpTimeOut As Integer
    End Structure
    Public Sub New(ByVal TcpPort As Integer, ByVal TcpUrl As String, ByVal TcpTimeOut As Integer)
        CreateTcpClient(TcpPort, TcpUrl, TcpTimeOut, False)
    End Sub
    Private Sub CreateTcpClient(ByVal TcpPort As Integer, ByVal TcpUrl As String, ByVal TcpTimeOut As Integer, ByVal NeedRemoting As Boolean)
        TcpClientInfo = New Remoting.TCP.TcpClientInfo
        With TcpClientInfo
            .TcpPort = TcpPort
            .TcpURL = TcpUrl
            ' The public constructor always passes False here.
            .NeedRemoting = NeedRemoting
            .WellKnownType = GetType(LicenseServer)
            .WellKnownTypeId = "NorlaRix.License.Server"
        End With
        ' The connection is made on a separate thread so the constructor returns at once; Server
        ' waits for the result. The thread then stays in the client's keep-alive loop (Connect), so it
        ' must not keep the program from ending.
        Dim th As New System.Threading.Thread(AddressOf CreateTcpClient)
        th.IsBackground = True
        th.Start()
    End Sub
    Private EventReceived As Boolean
    Private CreationTime As Date
    Private Sub CreateTcpClient()
        ' The flag and timestamp are reset before connecting, so Wait measures its six-second
        ' window from this attempt.
        EventReceived = False
        CreationTime = Now
        TcpClient = New Remoting.TCP.TcpClient(TcpClientInfo)
        TcpClient.Connect()
    End Sub
    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return TcpClient.IsConnected
        End Get
    End Property
    Public Sub ReTryToConnectServer1()
    End Sub

    Public Event TcpClientStateMessage(ByVal Sender As Object, ByVal e As Remoting.TCP.TcpClientEventArgs)
    Private mServer As LicenseServer
    Private Sub TcpClient_TcpClientStateMessage( _
        ByVal Sender As Object, _
        ByVal e As Remoting.TCP.TcpClientEventArgs) _
        Handles TcpClient.StateChanged
        ' Each state change overwrites the stored server with the one carried by the event and
        ' ends any pending Wait.
        mServer = CType(e.Server, LicenseServer)
        EventReceived = True
        RaiseEvent TcpClientStateMessage(Me, e)
    End Sub
    Public ReadOnly Property Server() As LicenseServer
        Get
            ' If no event arrives, the loop stops once more than six seconds have passed since
            ' CreationTime, and Nothing is returned.
            If mServer Is Nothing Then Wait()
            Return mServer
        End Get
    End Property
    Private Sub Wait()
        If Not EventReceived Then
            Do While Not (EventReceived Or CreationTime.AddSeconds(6) < Now)
                ' DoEvents keeps the calling thread's message queue running while it polls, so the
                ' UI stays responsive.
                System.Windows.Forms.Application.DoEvents()
            Loop
        End If

    End Sub
End Class
