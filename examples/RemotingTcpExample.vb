Imports cc.NorlaRix.Remoting.TCP

''' <summary>
''' 012: the TCP application server on a port (tcpserver [port], until Enter; tcpservice [port] under
''' mono-service) and a client that logs in, sends a message to every user, lists the users and the
''' messages it got, and logs out (tcpclient host port user text).
''' </summary>
Module RemotingTcpExample

    Function Server(Args As String(), AsService As Boolean) As Integer
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim Settings As New TcpSettings With {.ServerName = "127.0.0.1", .PortNumber = If(Args.Length > 0, CInt(Args(0)), 9012), .IsServerMode = True}
        Dim Service As New TcpService(New TcpServiceInfo(Settings, True))
        If AsService Then
            System.ServiceProcess.ServiceBase.Run(Service)
            Return 0
        End If
        Service.StartServer()
        Console.WriteLine("server on port " & Settings.PortNumber & "; Enter ends it")
        Console.ReadLine()
        Service.StopServer()
        Return 0
    End Function

    Function Client(Args As String()) As Integer
        If Args.Length < 4 Then
            Console.WriteLine("usage: tcpclient host port user text")
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim Info As New TcpClientInfo With {.TcpURL = Args(0), .TcpPort = CInt(Args(1)),
            .WellKnownType = GetType(TcpApplicationServer), .WellKnownTypeId = TcpServiceInfo.ApplicationServerId,
            .BroadcastEventsType = GetType(Broadcaster), .BroadcastEventsTypeId = TcpServiceInfo.BroadcasterId}
        Dim User As New ApplicationClient(Args(2), Info, True)
        AddHandler User.StateChanged, Sub(s, e) Console.WriteLine("state: " & e.StateText)
        User.Connect()
        Dim Limit = Now.AddSeconds(20)
        Do Until User.IsConnected OrElse Now > Limit
            Threading.Thread.Sleep(200)
        Loop
        Dim Result = User.Login()
        Console.WriteLine("login: " & Result.Type.ToString & " " & Result.Text)
        If Result.Type = TcpResultTypes.Ok Then
            User.SetData(New TcpData(TcpDataTypes.Message, New Message(User.Identity, MessageTypes.Message, Args(3))))
            For Each Identity As Identity In User.GetIdentities()
                Console.WriteLine("user: " & Identity.Text & " on " & Identity.ComputerName)
            Next
            For Each Data As TcpData In User.GetDatas()
                If TypeOf Data.Value Is Message Then Console.WriteLine("message from " & Data.Value.OwnerText & ": " & Data.Value.Text)
            Next
        End If
        User.Quit()
        Return If(Result.Type = TcpResultTypes.Ok, 0, 1)
    End Function

End Module
