' Runs the background side of a remoting TCP client: Start resets state, connects, then stays in a
' polling loop until quit. Connecting happens in stages: CreateChannel registers a client channel,
' GetServer obtains an ITcpServer proxy through Activator.GetObject and waits for it to answer,
' and, when broadcasting is enabled, GetBroadCaster obtains an IBroadcaster proxy and completes a
' Hello handshake confirmed by a broadcast event. Each stage reports progress by raising DoState
' with a TcpClientStateEventArgs, and incoming broadcast events go out through the same event. The
' loop shares flags with the owning TcpClient (IsConnectedRequest, IsRestart, IsConnectedBW) to
' answer its requests on this worker, and reconnects through FindRemoteServer when the periodic
' check fails.
Imports cc.NorlaRix.Threading
Imports System.Threading
Imports System.Windows.Forms
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting

Namespace cc.NorlaRix.Remoting.TCP
    ''' <summary>
    ''' Holds the worker state for one TcpClient; the TcpClient given to New must already carry its
    ''' TcpInfo because the constructor reads it at once.
    ''' </summary>
    Friend Class BWTcpClient
        Implements IBackGroundWork


        ''' <summary>
        ''' Server used to monitor the presence by broadcasting events.
        ''' </summary>
        Dim BroadCaster As IBroadcaster
        ''' <summary>
        ''' Wrapper that receives the broadcast events from the broadcast server.
        ''' </summary>
        WithEvents BCWrapper As BroadcastEventWrapper
        ''' <summary>
        ''' This flag indicates that the server answered to the Hello request.
        ''' This means that the server is a broadcast server and answers to the hello request.
        ''' </summary>
        Dim BCResponse As Boolean
        ''' <summary>
        ''' Time of the last stay alive log entry
        ''' </summary>
        Dim LastStayAliveTime As Date
        ''' <summary>
        ''' default start value for the ListenerPortNumber
        ''' </summary>
        Dim TCPListenerPortNumber As Integer = 0
        ''' <summary>
        ''' The Channel to be used as the CLientChannel for communication with the server.
        ''' </summary>
        Dim Channel As Channel
        ''' <summary>
        ''' Url from the server. Only the Internet address wihtout the protocol (no tcp://)
        ''' </summary>
        Dim Url As String
        ''' <summary>
        ''' Default time out in seconds 
        ''' </summary>
        ''' <remarks>The default time out is 6 seconds</remarks>
        Dim TimeOut As Integer
        ''' <summary>
        ''' TcpClient. Used to communicate with the Server pr BCServer
        ''' </summary>
        Dim TcpClient As TcpClient
        ''' <summary>
        ''' Info Used to create and maintain the communication between Client and Server
        ''' </summary>
        Dim TcpInfo As ITcpClientInfo
        ''' <summary>
        ''' Flag to disable recursion
        ''' </summary>
        Dim OnServer As Boolean
        ''' <summary>
        ''' Proxy to the server. Server could be a server with more function then just a simple server. 
        ''' </summary>
        ''' <remarks>
        ''' It This proxy who offers the most important fuctionality. 
        ''' </remarks>
        Dim mServer As ITcpServer
        ''' <summary>
        ''' Last exception that occurred while connecting
        ''' </summary>
        Friend Ex As Exception
        ''' <summary>
        ''' Flag that will be toggled from the code that monitors the existence of the server
        ''' </summary>
        Friend IsStayAlive As Boolean
        ''' <summary>
        ''' Flag that indicates that the client should end
        ''' </summary>
        Dim IsQuit As Boolean
        ''' <summary>
        ''' flag to indicates that the server is capable of broadcast messages
        ''' </summary>
        Dim IsBroadCasted As Boolean

        ''' <summary>
        ''' Carries both connection state changes (a TcpClientStateEventArgs) and forwarded
        ''' broadcast events (an IBroadcastEventArgs) inside a BackGroundWorkEventArgs, so handlers
        ''' tell them apart by the wrapped payload.
        ''' </summary>
        Public Event DoState(sender As Object, e As BackGroundWorkEventArgs) Implements IBackGroundWork.DoState
        ''' <summary>
        ''' indication thet the process is initializing. True = if the task runns false if quit
        ''' </summary>
        Public IsExecuting As Boolean

        ''' <summary>
        ''' Reset to Empty by Clear; WatchTimer_Tick compares each newly computed state against it.
        ''' </summary>
        Private LastWatchState As ConnectionStates

        Private WithEvents WatchTimer As Windows.Forms.Timer

        Public Sub New(ByVal TcpClient As TcpClient)
            Me.TcpClient = TcpClient
            TcpInfo = Me.TcpClient.TcpInfo
            ' TimeOut bounds WaitForBCEvent, so the Hello reply must arrive within 6 seconds.
            TimeOut = 6
            ' The broadcast flag is copied once here; GetBroadCaster, BroadcastLogin,
            ' WaitForBCEvent and the stay-alive loop use this copy, while FindRemoteServer2 and
            ' SendBroadcastMessage read the live TcpClient value.
            IsBroadCasted = Me.TcpClient.IsBroadCasted
        End Sub

        ''' <summary>
        ''' The getter returns mServer, but returns Nothing when reached again while a get is in
        ''' progress (OnServer set), which stops the property from recursing into itself; assigning
        ''' to Server inside Get sets the return value, not mServer.
        ''' </summary>
        Private Property Server As ITcpServer
            Get
                If OnServer Then
                    Return Nothing
                End If
                OnServer = True
                Server = mServer
                OnServer = False
            End Get
            Set(value As ITcpServer)
                mServer = value
            End Set
        End Property
        ''' <summary>
        ''' Should return true if the process should not be stopped. True = if the task runns false if quit
        ''' </summary>
        ''' <returns></returns>
        Public Function Quit() As Boolean Implements IBackGroundWork.Quit
            ' While Start is still in its connection phase the request is refused and nothing is
            ' reset; otherwise IsQuit ends the CheckPresense, WaitForBCEvent and stay-alive loops,
            ' and Clear drops the proxy and unregisters the channel.
            If IsExecuting Then
                Return False
            End If
            IsQuit = True
            Clear()
        End Function
        ''' <summary>
        ''' Starts the client
        ''' </summary>
        Public Sub Start() Implements IBackGroundWork.Start
            ' IsExecuting stays true only through Clear and FindRemoteServer, which is the window
            ' in which Quit is refused.
            IsExecuting = True
            Try
                Clear()
                FindRemoteServer()
                IsExecuting = False

                ' The stay-alive loop blocks this worker until IsStayAlive is cleared or IsQuit is
                ' set.
                If True Then
                    IsStayAlive = True
                    ' Marked before the loop starts so code waiting for the first connection
                    ' attempt is released, since this call does not return until quit.
                    TcpClient.IsFirstConnectDone = True
                    StayAliveWithBCServer()
                    IsStayAlive = False
                Else
                    WatchState()
                End If

            Catch ex As Exception

            End Try
            ' Set again after the Try so the flag is true even when FindRemoteServer or the loop
            ' throws, because exceptions are swallowed here.
            TcpClient.IsFirstConnectDone = True
            IsExecuting = False
        End Sub

        Private Sub WatchState()
            ' A Windows Forms timer raises Tick on the thread that pumps messages, here every 1000
            ' ms.
            Me.WatchTimer = New Windows.Forms.Timer
            WatchTimer.Interval = 1000
            WatchTimer.Enabled = True
            WatchTimer.Start()
        End Sub

        Private Sub WatchTimer_Tick(sender As Object, e As EventArgs) Handles WatchTimer.Tick
            Dim State As ConnectionStates
            ' Connected when the proxy answers; otherwise the last raised state (mState), mapped
            ' by TcpMaster.GetConnectionStateOf, decides between Connecting and Disconnected.
            If Server IsNot Nothing AndAlso Server.IsConnected Then
                State = ConnectionStates.Connected
            ElseIf TcpMaster.GetConnectionStateOf(mState) = ConnectionStates.Connecting Then
                State = ConnectionStates.Connecting
            Else
                State = ConnectionStates.Disconnected
            End If
            If LastWatchState = State Then
                Exit Sub
            End If
            ' DoStateChanged also suppresses the event when the state equals the last one raised.
            DoStateChanged(Server, CType(State, TcpClientStates))
        End Sub

        Private Sub Clear()
            ' Resets per-connection state before a new attempt; it also clears IsStayAlive, which
            ' callers running inside the stay-alive loop must restore.
            IsStayAlive = False
            LastWatchState = ConnectionStates.Empty
            WatchTimer = Nothing
            Ex = Nothing
            Server = Nothing
            ' The channel is unregistered before being dropped so the next CreateChannel can
            ' register a new one.
            If Channel IsNot Nothing Then Channel.UnRegisterChannels()
            Channel = Nothing
            IsExecuting = False
        End Sub

        Private Sub DoStateChanged(Server As ITcpServer, State As TcpClientStates)
            DoStateChanged(Server, State, Nothing)
        End Sub

        Private mState As TcpClientStates

        Private Sub DoStateChanged(Server As ITcpServer, State As TcpClientStates, Ex As Exception)
            ' Raises DoState only on a change: Connecting raised twice in a row gives one event,
            ' and a second Error with a different exception is not raised either.
            If State = mState Then
                Exit Sub
            End If
            mState = State
            Dim arg As New TcpClientStateEventArgs(Server, State, Ex)
            RaiseEvent DoState(Me, New BackGroundWorkEventArgs(arg))
        End Sub

        ''' <summary>
        ''' Shared, so only one FindRemoteServer runs at a time across all instances; a caller
        ''' arriving meanwhile, such as SendBroadcastMessage on another thread, gets False at once
        ''' instead of waiting.
        ''' </summary>
        Private Shared IsIn As Boolean


        Private Function FindRemoteServer() As Boolean
            If IsIn Then
                Return False
            End If
            IsIn = True
            Try
                DoStateChanged(Server, TcpClientStates.Initializing)
                If CheckTcpInfo() Then
                    If FindRemoteServer2() Then
                        IsIn = False
                        Return True
                    End If
                    ' Clear sets IsStayAlive to False; saving and restoring it keeps
                    ' StayAliveWithBCServer looping when it calls this method to reconnect.
                    Dim StayAlive As Boolean = IsStayAlive
                    ' The second attempt starts from a fresh channel and proxy because Clear
                    ' discarded both.
                    Clear()
                    IsStayAlive = StayAlive
                    If FindRemoteServer2() Then
                        IsIn = False
                        Return True
                    End If
                    ' Ex holds the exception recorded during the second attempt by CreateChannel,
                    ' GetServer or GetBroadCaster, since Clear reset it before that attempt.
                    DoStateChanged(Nothing, TcpClientStates.Error, Ex)
                Else
                    DoStateChanged(Nothing, TcpClientStates.Error, New Exception("Tcp/Url Configuration error"))
                End If
                ' Reached only after both attempts or the configuration check failed, so a failed
                ' search ends with Error followed by Initialized.
                DoStateChanged(Server, TcpClientStates.Initialized)
            Catch ex As Exception
                Dim x = ex
                x = x
            End Try
            IsIn = False
        End Function

        Private Function FindRemoteServer2() As Boolean
            If Not CreateChannel() Then
                Return False
            End If
            If Not GetServer() Then
                Return False
            End If
            ' Broadcast setup is required only when the TcpClient has broadcasting enabled; then a
            ' missing broadcaster makes the whole attempt fail even though the server proxy
            ' answered.
            If TcpClient.IsBroadCasted Then
                If GetBroadCaster() Then
                    Return True
                End If
                Return False
            Else
                Return True
            End If
        End Function

        Private Function CreateChannel() As Boolean
            Try
                Dim HasError As Boolean = False
                ' An existing channel is reused, so only the first attempt after Clear builds one
                ' from Url and TCPListenerPortNumber.
                If Channel Is Nothing Then
                    Channel = New Channel(Url, TCPListenerPortNumber)
                End If
                HasError = Not Channel.RegisterChannel
                If HasError Then
                Else
                    Return True
                End If
                ' On registration failure the channel's own exception becomes Ex and the function
                ' returns False.
                Ex = Channel.LastException
            Catch ex As Exception
                Me.Ex = ex
            End Try
        End Function

        Private Function CheckTcpInfo() As Boolean
            Url = TcpInfo.TcpURL
            ' VB string comparison treats Nothing as an empty string, so both an empty and a
            ' missing URL fail the check.
            If Url > "" Then
                Return True
            Else
            End If
        End Function

        Private Function GetServer() As Boolean
            Try
                DoStateChanged(Server, TcpClientStates.Connecting)
                ' The channel's Url replaces the configured one and is also used later for the
                ' broadcaster URI.
                Url = Channel.Url
                Dim uri = "Tcp://" & Url & ":" & TcpInfo.TcpPort.ToString & "/" & TcpInfo.WellKnownTypeId
                ' Activator.GetObject only builds a proxy without contacting the server, so
                ' reachability is first tested by the remote calls below.
                Server = CType(Activator.GetObject(TcpInfo.WellKnownType,
                                                    uri),
                                                    ITcpServer)
                If Server IsNot Nothing Then
                    ' The first remote call; if the server is unreachable it throws and the
                    ' exception is kept in Ex.
                    Server.IsLogging = TcpInfo.IsLogging
                    If CheckPresense() Then
                        DoStateChanged(Server, TcpClientStates.Connected)
                        Return True
                    End If
                Else
                End If
            Catch ex As Exception
                Me.Ex = ex
            End Try
        End Function

        Dim Exists As Boolean

        Dim OnCheckPresense As Boolean

        Private Function CheckPresense() As Boolean
            If IsQuit Then
                Return False
            End If
            Try
                Exists = False
                Dim t = Now
                ' Retries for up to 12 seconds with no pause between attempts, swallowing each
                ' exception, until writing IsConnected and reading it back gives True.
                While (Now - t).TotalSeconds <= 12
                    Try
                        Server.IsConnected = True
                        ' IsQuit is checked on each pass so a quit ends the wait with False.
                        If Not IsQuit AndAlso Server IsNot Nothing AndAlso Server.IsConnected Then
                            Exists = True
                            Return True
                        End If
                    Catch ex As Exception
                    End Try
                End While
            Catch ex As Exception

            End Try
        End Function

        Private Sub CheckRemoteServerPresense()
            If IsQuit Then
                Exit Sub
            End If
            Try
                Server.IsConnected = True
                If Not IsQuit AndAlso Server IsNot Nothing AndAlso Server.IsConnected Then
                    Exists = True
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
        End Sub

        Private Function GetBroadCaster() As Boolean
            Try
                ' When the copied flag is False the function returns False without contacting
                ' anything.
                If IsBroadCasted Then
                    DoStateChanged(Server, TcpClientStates.BCConnecting)
                    Log("create Broadcaster")
                    ' The broadcaster lives on the same host and port as the server, under
                    ' BroadcastEventsTypeId.
                    BroadCaster = CType(Activator.GetObject(TcpInfo.BroadcastEventsType,
                                                             "Tcp://" & Url & ":" & TcpInfo.TcpPort.ToString & "/" & TcpInfo.BroadcastEventsTypeId),
                                                             IBroadcaster)
                    If BroadCaster IsNot Nothing Then
                        Log("Broadcaster created")
                        If BroadcastLogin() Then
                            DoStateChanged(Server, TcpClientStates.BCConnected)
                            Return True
                        End If
                        Log("Broadcast Login failed")
                    Else
                        Log("unable to create Broadcaster")
                    End If
                End If
            Catch ex As Exception
                Log("GetBroadCaster error: " & ex.Message)
                Me.Ex = ex
            End Try
        End Function

        Private Function BroadcastLogin() As Boolean
            Try
                ' Reset before Hello so a reply from an earlier login cannot satisfy
                ' WaitForBCEvent.
                BCResponse = False
                If IsBroadCasted Then
                    Log("BroadcastLogin")
                    If Server IsNot Nothing AndAlso Server.IsConnected Then
                        ' Broadcast login needs the server proxy to also implement ITcpBCServer.
                        If TypeOf Server Is ITcpBCServer Then
                            Dim BCServer As ITcpBCServer = CType(Server, ITcpBCServer)
                            Log("Contacting Broadcast Server")
                            ' BCWrapper is declared WithEvents, so this assignment hooks
                            ' MessageArrivedLocally, which is how the Hello reply comes back.
                            BCWrapper = New BroadcastEventWrapper(BroadCaster, TcpInfo.Identity)
                            Log("BCWrapper created")
                            BCServer.BCEventWrapper = BCWrapper
                            Log("BCWrapper assigned. Say Hello")
                            ' Success does not depend on this call's result but on a Hello system
                            ' event arriving through the wrapper.
                            BCServer.Hello(TcpInfo.Identity)
                            Log("BC Hello send")
                            If WaitForBCEvent() Then
                                Return True
                            End If
                        Else
                            Log("the server is not a Broadcasting server")
                        End If
                    ElseIf Server Is Nothing Then
                        Log("the server is nothing")
                    Else
                        Log("the server is not connected")
                    End If
                End If
            Catch ex As Exception
                Log("BCLogin.Ex: " & ex.Message)
            End Try
        End Function

        Private Function WaitForBCEvent() As Boolean
            If IsBroadCasted Then
                Dim StartTime As Date = Now
                ' Polls every 250 ms for up to TimeOut seconds, about 24 polls with 6 seconds;
                ' DoEvents lets pending window messages run meanwhile.
                Do Until StartTime.AddSeconds(TimeOut) <= Now OrElse IsQuit
                    System.Windows.Forms.Application.DoEvents()
                    If BCResponse Then
                        Log("BC server event received")
                        Return True
                    End If
                    If IsQuit Then
                        Exit Do
                    End If
                    Thread.Sleep(250)
                Loop
                Log("BC server not responding")
            End If
        End Function

        Private Sub BCWrapper_MessageArrivedLocally(e As IBroadcastEventArgs) Handles BCWrapper.MessageArrivedLocally
            ' Only a System event whose class is a Hello BroadcastSystemArgs completes the login
            ' handshake.
            If e.EventId = BroadcastEventIds.System Then
                If TypeOf e.Class Is BroadcastSystemArgs Then
                    Dim Args As BroadcastSystemArgs = CType(e.Class, BroadcastSystemArgs)
                    If Args.Type = BCSystemArgTypes.Hello Then BCResponse = True
                End If
            End If
            ' Every event, including the Hello reply, is forwarded to DoState listeners.
            DoBroadcastEvent(e)
        End Sub

        Public Sub SendBroadcastMessage(e As IBroadcastEventArgs)
            ' Messages are dropped without error when the TcpClient is not connected or
            ' broadcasting is off; if another FindRemoteServer is already running, the reconnect
            ' returns at once and the retry uses the current broadcaster.
            If TcpClient.IsConnected AndAlso TcpClient.IsBroadCasted Then
                Try
                    BroadCaster.SendBroadcastMessage(e)
                Catch ex As Exception
                    ' A failed send triggers a reconnect through FindRemoteServer. A second
                    ' failure is reported as a BCError state and is not thrown.
                    FindRemoteServer()
                    Try
                        BroadCaster.SendBroadcastMessage(e)
                    Catch ex2 As Exception
                        DoStateChanged(Server, TcpClientStates.BCError, ex2)
                    End Try
                End Try
            End If
        End Sub

        Private Sub DoBroadcastEvent(e As IBroadcastEventArgs)
            ' Unlike DoStateChanged, this path has no duplicate filter, so every broadcast event
            ' is raised.
            RaiseEvent DoState(Me, New BackGroundWorkEventArgs(e))
        End Sub

        Private Sub StayAliveWithBCServer()
            ' SleepTime starts at 100 ms and is raised to 3000 ms after the first failed check; it
            ' stays there for the rest of the loop.
            Dim SleepTime As Integer = 100
            Dim Count As Long
            Dim Name As String = TcpInfo.Identity.Name
            Do While IsStayAlive AndAlso Not IsQuit
                ' IsConnectedRequest and IsRestart are requests set on the TcpClient; this loop
                ' answers them on the worker thread and clears each flag so a request is handled
                ' once.
                If TcpClient.IsConnectedRequest Then
                    ' Gives the client one more SleepTime to set its server before the query.
                    If TcpClient.Server Is Nothing Then Thread.Sleep(SleepTime)
                    If TcpClient.Server IsNot Nothing Then
                        Try
                            ' The remote call throws when the server is gone; that counts as not
                            ' connected.
                            TcpClient.IsConnectedBW = TcpClient.Server.IsConnected
                        Catch ex As Exception
                            TcpClient.IsConnectedBW = False
                        End Try
                    Else
                        TcpClient.IsConnectedBW = False
                    End If
                    TcpClient.IsConnectedRequest = False
                ElseIf TcpClient.IsRestart Then
                    TcpClient.IsRestart = False
                    TcpClient.ReStartBW()
                Else
                    Thread.Sleep(SleepTime)
                End If
                ' Skipped when IsStayAlive was cleared during this pass, for example by Quit
                ' calling Clear.
                If IsStayAlive Then
                    Dim IsLogging As Boolean = False
                    Count += 1
                    ' The time check runs only every 24th pass, about every 2.4 seconds with 100
                    ' ms sleeps, and a log line is written at most once per 30 minutes.
                    If Count Mod 24 = 0 Then
                        If LastStayAliveTime.Ticks = 0 OrElse (Now - LastStayAliveTime).TotalMinutes > 30 Then
                            LastStayAliveTime = Now
                            IsLogging = True
                            TcpClient.Log("StayAlive_WithBCServer", Now.ToString)
                        End If
                    End If
                    Dim IsOk As Boolean = False
                    Try
                        If Server IsNot Nothing Then
                            If Server.IsConnected Then
                                If IsBroadCasted AndAlso TypeOf Server Is ITcpBCServer Then
                                    Dim BCServer As ITcpBCServer = CType(Server, ITcpBCServer)
                                    ' For a broadcast server the heartbeat is a Hello with the
                                    ' identity name and its Boolean result decides health; other
                                    ' servers only need IsConnected to be True.
                                    IsOk = BCServer.Hello(Name)
                                Else
                                    IsOk = True
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    If IsLogging Then TcpClient.Log("StayAliveWithBCServer.IsOk", IsOk.ToString)
                    ' On a failed heartbeat the loop reconnects through FindRemoteServer, which
                    ' preserves IsStayAlive so the loop continues, and the 3000 ms SleepTime then
                    ' spaces further attempts about 3 seconds apart.
                    If Not IsOk AndAlso Not IsQuit Then
                        If Not IsOk Then
                            If SleepTime = 1000 Then
                                DoStateChanged(Server, TcpClientStates.ConnectionBreak)
                            Else
                                If IsLogging Then TcpClient.Log("StayAliveWithBCServer", "FindRemoteServer")
                                FindRemoteServer()
                            End If
                            SleepTime = 3000
                        Else
                            DoStateChanged(Server, TcpClientStates.ConnectionBreak)
                            Exit Do
                        End If
                    End If
                End If
                If IsQuit Then
                    Exit Do
                End If
            Loop
            TcpClient.Log("StayAliveWithBCServer", "Exit do")
        End Sub

        ''' <summary>
        ''' Both overloads pass straight through to the TcpClient's Log.
        ''' </summary>
        Private Sub Log(Text As String)
            TcpClient.Log(Text)
        End Sub

        Private Sub Log(Text As String, V As String)
            TcpClient.Log(Text, V)
        End Sub


    End Class


End Namespace
