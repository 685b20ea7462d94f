Imports cc.NorlaRix.Remoting.TCP

''' <summary>
''' 012 TCP remoting: a real TcpService (TcpApplicationServer and Broadcaster) in its own AppDomain
''' on a free loopback port, real clients in the test's domain. The server has a domain of its own
''' because remoting channels are per domain and a client's Quit unregisters every channel of its
''' domain.
''' </summary>
Public Class Remoting012TcpTests
    Implements IDisposable

    Public Class ServerDomain
        Inherits MarshalByRefObject
        Private Service As TcpService

        Public Sub Start(Port As Integer)
            Threading.ThreadPool.SetMinThreads(64, 64)
            cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
            Dim Settings As New TcpSettings With {.ServerName = "127.0.0.1", .PortNumber = Port, .IsServerMode = True}
            Service = New TcpService(New TcpServiceInfo(Settings, True))
            Service.StartServer()
        End Sub

        Public Sub [Stop]()
            Service.StopServer()
        End Sub

        Public Function Server() As TcpApplicationServer
            Return CType(Service.Server(TcpServiceInfo.ApplicationServerId), TcpApplicationServer)
        End Function

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function
    End Class

    Private ReadOnly Domain As AppDomain
    Private ReadOnly Host As ServerDomain
    Private ReadOnly Port As Integer
    Private ReadOnly Clients As New List(Of TcpClient)

    Public Sub New()
        ' Every client and server keeps pool threads busy in its loops (BackgroundWorker): the pool
        ' must not starve the runner.
        Threading.ThreadPool.SetMinThreads(64, 64)
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Port = FreePort()
        Domain = AppDomain.CreateDomain("TcpServer" & Port, Nothing, New AppDomainSetup With {.ApplicationBase = Path.GetDirectoryName(GetType(ServerDomain).Assembly.Location)})
        Host = CType(Domain.CreateInstanceAndUnwrap(GetType(ServerDomain).Assembly.FullName, GetType(ServerDomain).FullName), ServerDomain)
        Host.Start(Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each C In Clients
            Try
                C.Quit()
            Catch ex As Exception
            End Try
        Next
        Try
            Host.Stop()
        Catch ex As Exception
        End Try
    End Sub

    Shared Function FreePort() As Integer
        Dim L As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        FreePort = CType(L.LocalEndpoint, Net.IPEndPoint).Port
        L.Stop()
    End Function

    Shared Function WaitUntil(Condition As Func(Of Boolean), Seconds As Double) As Boolean
        Dim Limit = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Limit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return True
    End Function

    Private Function Info() As TcpClientInfo
        ' xunit waits for the asynchronous operations that a test starts under its context before it
        ' disposes the test: the clients' endless BackgroundWorkers would hold it for ever.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Return New TcpClientInfo With {.TcpURL = "127.0.0.1", .TcpPort = Port,
            .WellKnownType = GetType(TcpApplicationServer), .WellKnownTypeId = TcpServiceInfo.ApplicationServerId,
            .BroadcastEventsType = GetType(Broadcaster), .BroadcastEventsTypeId = TcpServiceInfo.BroadcasterId}
    End Function

    ''' <summary>A client of the test's server, connected and (unless told) logged in.</summary>
    Private Function NewClient(UserText As String, Optional Login As Boolean = True) As ApplicationClient
        Dim C As New ApplicationClient(UserText, Info(), True)
        Clients.Add(C)
        C.Connect()
        Assert.True(WaitUntil(Function() C.IsConnected, 20), UserText & " not connected")
        If Login Then Assert.Equal(TcpResultTypes.Ok, C.Login().Type)
        Return C
    End Function

    ''' <summary>Messages that reached the client through its polls (explicit or the watcher's).</summary>
    Private Shared Function Inbox(C As ApplicationClient) As List(Of Message)
        Dim Box As New List(Of Message)
        AddHandler C.AfterGetData, Sub(s, e)
                                       SyncLock Box
                                           For Each D As TcpData In e.TcpDatas
                                               If TypeOf D.Value Is Message Then Box.Add(CType(D.Value, Message))
                                           Next
                                       End SyncLock
                                   End Sub
        Return Box
    End Function

    <Fact>
    Sub Client_FollowsConnectLossAndReconnectAndGetsTheBroadcastHello()
        Dim States As New List(Of TcpClientStates)
        Dim Hellos As Integer
        ' A client that works in the background (as ApplicationClient does) and is not logged in.
        Dim C As New ApplicationClient("watcher", Info(), True)
        Clients.Add(C)
        AddHandler C.StateChanged, Sub(s, e)
                                       SyncLock States
                                           States.Add(e.State)
                                       End SyncLock
                                   End Sub
        AddHandler C.BroadcastEvent, Sub(s, e)
                                         If TypeOf e.Class Is BroadcastSystemArgs AndAlso CType(e.Class, BroadcastSystemArgs).Type = BCSystemArgTypes.Hello Then Hellos += 1
                                     End Sub
        C.Connect()
        Assert.True(WaitUntil(Function() States.Contains(TcpClientStates.BCConnected), 20))
        Assert.Equal({TcpClientStates.Initializing, TcpClientStates.Connecting, TcpClientStates.Connected, TcpClientStates.BCConnecting}, States.Take(4).ToArray)
        Assert.True(Hellos > 0)
        Assert.True(C.IsConnected)

        Host.Stop()
        Assert.True(WaitUntil(Function() States.Contains(TcpClientStates.Error), 30), String.Join(",", States))
        Assert.False(C.IsConnected)

        ' Reading IsConnected sets a new worker going once the old one has given up.
        States.Clear()
        Host.Start(Port)
        Assert.True(WaitUntil(Function() C.IsConnected, 30), String.Join(",", States))
        Assert.Contains(TcpClientStates.BCConnected, States)
    End Sub

    <Fact>
    Sub Sessions_LoginListedLogoutOrQuitGone_AndNoLoginWhileShutDown()
        Dim Anna = NewClient("Anna")
        Dim Ben = NewClient("Ben")
        Assert.True(Anna.IsLoggedIn)
        Dim Names = Ben.GetIdentities().Select(Function(I) I.Text).ToList
        Assert.Contains("Anna", Names)
        Assert.Contains("Ben", Names)
        Assert.Equal(Date.Today, Ben.GetIdentities()(Anna.UserName).LoginTime.Date)

        Assert.Equal(TcpResultTypes.Ok, Anna.Logout().Type)
        Assert.False(Anna.IsLoggedIn)
        Assert.False(Ben.GetIdentities().Contains(Anna.UserName))
        Dim Dora = NewClient("Dora")
        Dora.Quit()
        Assert.False(Ben.GetIdentities().Contains(Dora.UserName))

        Ben.Server.ShutDown(New Message(Ben.Identity, MessageTypes.ShutDown, "Wartung"))
        Dim Carl = NewClient("Carl", False)
        Dim Refused = Carl.Server.Login(Carl.Identity)
        Assert.Equal(TcpResultTypes.Failed, Refused.Type)
        Assert.Equal(TcpResultReasons.ShutDown, Refused.Reason)
        Assert.Equal("Wartung", Refused.Text)
        Assert.False(Carl.Login().Type = TcpResultTypes.Ok)

        Ben.Server.ClearShutDown()
        Assert.Equal(TcpResultTypes.Ok, Carl.Login().Type)
    End Sub

    <Fact>
    Sub Sessions_TheCleanUpDropsOnlySessionsThatNoLongerHold()
        Dim Anna = NewClient("Anna")
        ' A session whose program is gone: logged in at the server, and nothing holds it.
        Dim Ghost As New Identity("Ghost")
        Anna.Server.TimeOutUserHoldSecs = 20
        Assert.Equal(TcpResultTypes.Ok, Anna.Server.Login(Ghost).Type)
        Assert.True(Anna.GetIdentities().Contains(Ghost.Name))
        ' The server's watcher cleans up every 30 seconds.
        Assert.True(WaitUntil(Function()
                                  Dim Names = Anna.GetIdentities()
                                  Return Names IsNot Nothing AndAlso Not Names.Contains(Ghost.Name)
                              End Function, 45))
        Assert.True(Anna.GetIdentities().Contains(Anna.UserName))
    End Sub

    <Fact>
    Sub Data_PassesThroughTheServer_EachDeliveredOnce()
        Dim Anna = NewClient("Anna")
        Dim Ben = NewClient("Ben")
        Dim AnnaBox = Inbox(Anna), BenBox = Inbox(Ben)
        Dim ToBen As New IdentityNames From {Ben.UserName}
        Assert.Equal(TcpResultTypes.Ok, Anna.SetData(ToBen, New TcpData(TcpDataTypes.Message, New Message(Anna.Identity, MessageTypes.Message, "nur Ben"))).Type)
        Assert.Equal(TcpResultTypes.Ok, Anna.SetData(New TcpData(TcpDataTypes.Message, New Message(Anna.Identity, MessageTypes.Message, "an alle"))).Type)
        Dim Two As New TcpDatas From {New TcpData(TcpDataTypes.Message, New Message(Anna.Identity, MessageTypes.Message, "eins")),
                                      New TcpData(TcpDataTypes.Message, New Message(Anna.Identity, MessageTypes.Message, "zwei"))}
        Assert.Equal(TcpResultTypes.Ok, Anna.SetDatas(ToBen, Two).Type)
        For I = 1 To 3
            Ben.GetDatas()
            Anna.GetDatas()
        Next
        SyncLock BenBox
            Assert.Equal({"an alle", "eins", "nur Ben", "zwei"}, BenBox.Select(Function(M) M.Text).OrderBy(Function(T) T).ToArray)
            Assert.Equal("Anna", BenBox(0).OwnerText)
        End SyncLock
        SyncLock AnnaBox
            Assert.Equal({"an alle"}, AnnaBox.Select(Function(M) M.Text).ToArray)
        End SyncLock

        Dim Colour As New TcpData("Colour", "blue") With {.ValueType = "Setting"}
        Assert.Equal(TcpResultTypes.Ok, Anna.SetGlobalData(Colour).Type)
        Assert.Equal("blue", Ben.GetDataByName("Colour").Value)
        Assert.Equal("Colour", Ben.GetDataByValueType("Setting").Name)
        Assert.True(Ben.HasDataByValueName("Colour"))
        Assert.True(Ben.RemoveDataByName("Colour"))
        Assert.Null(Ben.GetDataByName("Colour"))
    End Sub

    Private Shared Sub Check(Selector As IdentitiesSelector, UserText As String)
        For Each Item As ListViewItem In Selector.ListView1.Items
            Item.Checked = Item.Text = UserText
        Next
    End Sub

    <Fact>
    Sub Admin_DownNoticeShutdownClearAndRemoteAssistance()
        Dim Admin = NewClient("Admin")
        Dim Ben = NewClient("Ben")
        Dim BenBox = Inbox(Ben)
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixTests"
        cc.My.LayoutMaster.TextValue("ShutDownTexts") = ""
        Using F As New Form
            Dim Editor As New IdentitiesAdminEditor With {.Dock = DockStyle.Fill}
            F.Controls.Add(Editor)
            F.Show()
            Editor.Fill()
            Editor.SetData(Admin)
            Check(Editor.IdentitiesUserEditor1.IdentitiesSelector1, "Ben")
            Editor.IdentitiesUserEditor1.TextMessage.Text = "Server geht um 18 Uhr herunter"

            Editor.bDownMsg.PerformClick()
            Ben.GetDatas()
            Assert.Contains(BenBox, Function(M) M.Type = MessageTypes.DownMessage AndAlso M.Text = "Server geht um 18 Uhr herunter")

            Editor.bShutDown.PerformClick()
            Dim Carl = NewClient("Carl", False)
            Assert.Equal(TcpResultReasons.ShutDown, Carl.Server.Login(Carl.Identity).Reason)
            BenBox.Clear()
            Ben.GetDatas()
            Assert.Equal({MessageTypes.ShutDown}, BenBox.Select(Function(M) M.Type).ToArray)

            Editor.bClearShutdown.PerformClick()
            Assert.Equal(TcpResultTypes.Ok, Carl.Login().Type)

            BenBox.Clear()
            Editor.bRemote.PerformClick()
            Ben.GetDatas()
            Assert.Contains(BenBox, Function(M) M.Type = MessageTypes.RemoteAssistance AndAlso M.OwnerText = "Admin")

            ' Texts saved under a name are listed at once and come back in the next editor; one deleted there stays deleted.
            For Each Saved In {"Pause", "Wartung"}
                Editor.IdentitiesUserEditor1.TextMessage.Text = Saved
                WorkDialogs(Of Form)(Sub() Editor.bSaveMsg.PerformClick(),
                                     Sub(D)
                                         D.Controls.OfType(Of TextBox).Single.Text = "Name " & Saved
                                         D.AcceptButton.PerformClick()
                                     End Sub)
            Next
            Assert.Equal(2, Editor.Listbox.Items.Count)
            Dim Again As New IdentitiesAdminEditor With {.Dock = DockStyle.Fill}
            F.Controls.Add(Again)
            Again.SetData(Admin)
            Assert.Equal({"Pause", "Wartung"}, Again.Listbox.Items.Cast(Of IdentitiesAdminEditor.Item).Select(Function(I) I.ListText))
            Again.Listbox.SelectedIndex = 1
            Again.bDeleteMsg.PerformClick()
            Assert.Equal(1, Again.Listbox.Items.Count)
            Dim Third As New IdentitiesAdminEditor With {.Dock = DockStyle.Fill}
            F.Controls.Add(Third)
            Third.SetData(Admin)
            Assert.Equal({"Pause"}, Third.Listbox.Items.Cast(Of IdentitiesAdminEditor.Item).Select(Function(I) I.ListText))
        End Using
    End Sub

    <Fact>
    Sub Users_ListedAndAMessageSentToTheChosenOne()
        Dim Anna = NewClient("Anna")
        Dim Ben = NewClient("Ben")
        Dim Carl = NewClient("Carl")
        Dim BenBox = Inbox(Ben), CarlBox = Inbox(Carl)
        Using F As New IdentitiesUserForm
            Dim Sent As IdentitiesMessageEventArgs = Nothing
            AddHandler F.AfterSendMessage, Sub(s, e) Sent = e
            F.Fill()
            F.SetData(Anna)
            F.Show()
            Dim Selector = F.IdentitiesUserEditor1.IdentitiesSelector1
            Assert.Equal({"Anna", "Ben", "Carl"}, Selector.ListView1.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).OrderBy(Function(T) T).ToArray)
            Check(Selector, "Ben")
            F.IdentitiesUserEditor1.TextMessage.Text = "Kaffee?"
            F.IdentitiesUserEditor1.bSend.PerformClick()
            Assert.NotNull(Sent)
            Assert.Equal({Ben.UserName}, Sent.Recepients.ToArray)
        End Using
        Ben.GetDatas()
        Carl.GetDatas()
        Assert.Equal({"Kaffee?"}, BenBox.Select(Function(M) M.Text).ToArray)
        Assert.Empty(CarlBox)
    End Sub

    <Fact>
    Sub StatusBar_ShowsConnectedThenStoppedAndReconnectsOnRun()
        Dim Anna = NewClient("Anna", False)
        Using F As New Form
            Dim Bar As New TcpClientBar
            F.Controls.Add(Bar)
            F.Show()
            Bar.Fill()
            Bar.SetData(Anna)
            Assert.Equal(TcpClientStates.BCConnected, Bar.State)
            Anna.IsStopped = False
            Assert.Equal(TcpClientStates.BCConnected, Bar.State)
            Anna.Stop()
            Assert.Equal(TcpClientStates.Stop, Bar.State)
            Assert.Equal(TcpClient.TcpStateText(TcpClientStates.Stop), Bar.lbText.Text)
            Assert.True(Bar.btRun.Visible)
            Bar.btRun.PerformClick()
            Assert.True(WaitUntil(Function() Bar.State = TcpClientStates.BCConnected, 30))
        End Using
    End Sub

    <Fact>
    Sub Settings_EditedInTheFormAndPingTested()
        Dim Settings As New TcpSettings With {.ServerName = "127.0.0.1", .PortNumber = Port}
        Dim Timer As New Timer With {.Interval = 200}
        AddHandler Timer.Tick, Sub()
                                   For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If TypeOf Open Is TcpForm Then
                                           Timer.Stop()
                                           CType(Open, TcpForm).TcpEditor1.TextPort.Text = "9100"
                                           CType(Open, TcpForm).OK_Button.PerformClick()
                                       End If
                                   Next
                               End Sub
        Timer.Start()
        Assert.True(TcpMaster.Edit(Settings))
        Assert.Equal(9100, Settings.PortNumber)
        Assert.Equal("127.0.0.1", Settings.ServerName)

        Dim Copy As New TcpSettings
        Copy.FromBox(Settings.ToBox())
        Assert.Equal(9100, Copy.PortNumber)
        Assert.Equal(TcpConnectionStates.PingReady, Copy.TestConnection())
        Copy.ServerName = ""
        Assert.Equal(TcpConnectionStates.ConfigFailed, Copy.TestConnection())

        Using F As New Form
            Dim Editor As New TcpEditor
            F.Controls.Add(Editor)
            F.Show()
            Editor.Fill()
            Editor.SetData(Settings)
            Dim Result As TcpSettingsTestEventArgs = Nothing
            AddHandler Editor.TcpTestResult, Sub(s, e) Result = e
            AnswerDialogs(Sub() Editor.bTest.PerformClick())
            Assert.Equal(TcpConnectionStates.PingReady, Result.TestResult)
        End Using
    End Sub

    <Fact>
    Sub Service_StartedWatchedAndStoppedThroughTheStandIn()
        Dim Name = "NorlaRixTcpTest" & Port
        Dim Exe = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ServerDomain).Assembly.Location), "..", "..", "..", "examples", "bin", "Debug", "Examples.exe"))
        Dim ServicePort = FreePort()
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(cc.NorlaRix.Remoting.ServiceController.ServicesKey & "\" & Name)
            Key.SetValue("ImagePath", Exe & " tcpservice " & ServicePort)
        End Using
        Try
            Using F As New Form
                Dim Editor As New ServiceEditor
                F.Controls.Add(Editor)
                F.Show()
                Editor.LanguageId = "EN"
                Editor.Fill()
                Editor.SetData(Name)
                Assert.Equal(ServiceStates.Stopped, Editor.ServiceStatus)
                Assert.EndsWith("stopped", Editor.Label1.Text)

                Assert.Equal(ServiceStates.Running, Editor.StartService())
                Assert.EndsWith("running", Editor.Label1.Text)
                Assert.True(TcpMaster.ServiceMaster(Name).IsRunning)
                Dim ToService = Info()
                ToService.TcpPort = ServicePort
                Dim Client As New ApplicationClient("service", ToService, True)
                Clients.Add(Client)
                Client.Connect()
                Assert.True(WaitUntil(Function() Client.IsConnected, 30))

                Assert.Equal(ServiceStates.Stopped, Editor.StopService())
                Assert.False(TcpMaster.ServiceMaster(Name).IsRunning)

                Dim Missing As New ServiceEditor
                Dim Seen As ServiceEditor.ServiceEditorArgs = Nothing
                AddHandler Missing.StateChanged, Sub(s, e) Seen = e
                Missing.SetData(Name & "Missing")
                Assert.Equal(ServiceStates.ErrorOccured, Seen.State)
            End Using
        Finally
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(cc.NorlaRix.Remoting.ServiceController.ServicesKey & "\" & Name, False)
        End Try
    End Sub

End Class
