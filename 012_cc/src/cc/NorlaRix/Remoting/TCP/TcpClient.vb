' Wraps a background connection worker (BWTcpClient) and turns the state and broadcast
' notifications it sends into public events. Notifications arrive from the worker directly or
' through a BackGroundMaster queue, and every state change passes through DoStateChanged. That
' method ignores repeats, records the server, raises a specific event and then StateChanged, and
' restarts the worker after a break in a live connection. A one-millisecond start timer enforces
' the connection timeout by calling Stop. A one-second watch timer polls IsConnected, which waits
' on flags shared with the worker. Stop and Quit tell the worker to quit, clear the queue, wait up
' to ConnectionTimeOut seconds and then report a final state.
Imports System.Runtime.Remoting
Imports cc.NorlaRix.Remoting
Imports cc.NorlaRix.Threading

Namespace cc.NorlaRix.Remoting.TCP
''' <summary>
''' Inheriting MarshalByRefObject lets remoting pass instances by reference rather than by copy.
''' </summary>
Public Class TcpClient
    Inherits MarshalByRefObject


    ''' <summary>
    ''' Last state accepted by DoStateChanged; a notification carrying the same state is dropped.
    ''' </summary>
    Private State As TcpClientStates
    ''' <summary>
    ''' Set on the first Connected and never reset here; it gates both the watch timer's break check
    ''' and the automatic restart after ConnectionBreak.
    ''' </summary>
    Private WasConnected As Boolean
    Private WasBCConnected As Boolean

    Private WithEvents WatchTimer As System.Windows.Forms.Timer
    Private WithEvents StartTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Deadline for the current connection attempt, checked on every start timer tick.
    ''' </summary>
    Private StartTime As DateTime
    Public Event Initializing(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Initialized(ByVal Sender As Object, ByVal e As TcpClientStateEventArgs)
    Public Event StateChanged(ByVal Sender As Object, ByVal e As TcpClientStateEventArgs)
    Public Event Connecting(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Connected(ByVal sender As Object, ByVal e As TcpClientEventArgs)
    Public Event BCConnecting(ByVal sender As Object, ByVal e As TcpClientEventArgs)
    Public Event BCConnected(ByVal sender As Object, ByVal e As TcpClientEventArgs)
    Public Event DisConnected(ByVal sender As Object, ByVal e As TcpClientStateEventArgs)
    Public Event BroadcastEvent(ByVal Sender As Object, ByVal e As IBroadcastEventArgs)
    ''' <summary>
    ''' Set when the start timer's deadline passes, so the following Stop reports Error instead of
    ''' Stop.
    ''' </summary>
    Private IsTimeOut As Boolean
    ''' <summary>
    ''' True queues the worker on BGMaster in Connect; False starts it directly.
    ''' </summary>
    Protected Friend IsUseBGWork As Boolean
    Friend TcpInfo As ITcpClientInfo
    Private WithEvents BGWork As BWTcpClient
    Friend WithEvents BGMaster As BackGroundMaster
    ''' <summary>
    ''' IsQuit and IsQuitting block ReStartBW; Stop sets both and clears them again before it
    ''' returns.
    ''' </summary>
    Private IsQuit As Boolean
    Private IsQuitting As Boolean
    ''' <summary>
    ''' Seconds allowed for a connection attempt and for waiting on the worker in Stop and Quit; the
    ''' constructor sets 13.
    ''' </summary>
    Private ConnectionTimeOut As Integer
    ''' <summary>
    ''' Dispatches by argument type: state arguments go through DoStateChanged, broadcast arguments
    ''' are re-raised, and any other argument is ignored.
    ''' </summary>
    Private Sub BGWork_DoState(ByVal sender As Object, ByVal e As BackGroundWorkEventArgs) Handles BGWork.DoState
        If TypeOf e.Args Is TcpClientStateEventArgs Then
            DoStateChanged(CType(e.Args, TcpClientStateEventArgs))
        ElseIf TypeOf e.Args Is IBroadcastEventArgs Then
            RaiseEvent BroadcastEvent(Me, CType(e.Args, IBroadcastEventArgs))
        End If
    End Sub

    ''' <summary>
    ''' Same dispatch as BGWork_DoState, for notifications delivered through the job queue.
    ''' </summary>
    Private Sub BGMaster_StateChanged(ByVal sender As Object, ByVal e As BackGroundJobEventArgs) Handles BGMaster.StateChanged
        If TypeOf e.Args Is TcpClientStateEventArgs Then
            DoStateChanged(CType(e.Args, TcpClientStateEventArgs))
        ElseIf TypeOf e.Args Is IBroadcastEventArgs Then
            RaiseEvent BroadcastEvent(Me, CType(e.Args, IBroadcastEventArgs))
        End If
    End Sub
    Private mIsStopped As Boolean
    Private OnIsConnected As Boolean
    Private OnServer As Boolean
    Friend Server As ITcpServer
    ''' <summary>
    ''' Friend flags shared with the worker: CheckBGWorkAlive replaces a worker only after
    ''' IsFirstConnectDone is set, and IsConnectedRequest and IsConnectedBW form the IsConnected
    ''' handshake.
    ''' </summary>
    Friend IsFirstConnectDone As Boolean
    Friend IsConnectedRequest As Boolean
    Friend IsConnectedBW As Boolean
    Friend IsRestart As Boolean
    ''' <summary>
    ''' Guard against ReStartBW re-entering itself, for instance through Connect raising a state
    ''' change.
    ''' </summary>
    Private OnRestart As Boolean
    ''' <summary>
    ''' Central state handler; for example Connecting followed by Connected starts the deadline,
    ''' raises Connecting, then raises Connected, stops the start timer and starts the watch timer.
    ''' </summary>
    Private Sub DoStateChanged(ByVal e As TcpClientStateEventArgs)
        ' Two ConnectionBreak notifications in a row raise events and attempt a restart only once.
        If (e.State = State) Then Return
        Me.State = e.State
        ' The server is replaced by whatever the arguments carry, including Nothing.
        Me.Server = e.Server
        Try
            Select Case e.State
                Case TcpClientStates.Connecting
                    ' Each Connecting resets the deadline to now plus ConnectionTimeOut.
                    InitStartTimer()
                    Try
                        RaiseEvent Connecting(Me, New EventArgs)
                    Catch ex As Exception

                    End Try
                Case TcpClientStates.Connected
                    WasConnected = True
                    Try
                        ' The connected flag passed along is read from the server at the moment of
                        ' the event.
                        RaiseEvent Connected(Me, New TcpClientEventArgs(Server, Server.IsConnected))
                    Catch ex As Exception

                    End Try
                    If StartTimer IsNot Nothing Then StartTimer.Stop()
                    InitWatchTimer()
                Case TcpClientStates.BCConnecting
                    Try
                        RaiseEvent BCConnecting(Me, New TcpClientEventArgs(Server, False))
                    Catch ex As Exception

                    End Try
                Case TcpClientStates.BCConnected
                    WasBCConnected = True
                    Try
                        RaiseEvent BCConnected(Me, New TcpClientEventArgs(Server, Server.IsConnected))
                    Catch ex As Exception

                    End Try
                ' All four ending states raise DisConnected with the original arguments, so
                ' handlers can read the state and exception.
                Case TcpClientStates.ConnectionBreak, _
                    TcpClientStates.Stop, _
                    TcpClientStates.Quit, _
                    TcpClientStates.Error
                    Try
                        RaiseEvent DisConnected(Me, e)
                    Catch ex As Exception

                    End Try

                Case Else
                    Try
                    Catch ex As Exception

                    End Try
            End Select
            ' Exceptions from the specific event handlers are caught one by one, so StateChanged
            ' is still raised after them.
            RaiseEvent StateChanged(Me, e)
        Catch ex As Exception

        End Try

        ' A break during the first attempt, before any Connected, does not restart, and neither
        ' does a break after Stop.
        If (e.State = TcpClientStates.ConnectionBreak AndAlso WasConnected) Then
            If Not mIsStopped Then
                ReStartBW()

            End If
        End If
    End Sub
#Region "Timer"

    ''' <summary>
    ''' The timer is created once and reused; a 1 ms interval makes the deadline check run about as
    ''' often as the message loop allows.
    ''' </summary>
    Private Sub InitStartTimer()
        If StartTimer Is Nothing Then
            StartTimer = New System.Windows.Forms.Timer
            StartTimer.Interval = 1
        End If
        StartTime = Now.AddSeconds(ConnectionTimeOut)
        StartTimer.Start()
    End Sub

    Private Sub StartTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartTimer.Tick
        ' Keeps ticking until the deadline has passed; with 13 seconds, a Connecting at 10:00:00
        ' times out on the first tick after 10:00:13.
        If StartTime > Now Then Return
        Log("TcpClient ConnectionTimeOut: " & ConnectionTimeOut)
        StartTimer.Stop()
        IsTimeOut = True
        ' Stop reads IsTimeOut, so the timeout surfaces as an Error state carrying the worker's
        ' exception.
        Me.Stop()
    End Sub

    ''' <summary>
    ''' Creates a fresh timer on every Connected, ticking once per second.
    ''' </summary>
    Private Sub InitWatchTimer()
        WatchTimer = New System.Windows.Forms.Timer
        WatchTimer.Interval = 1000
        WatchTimer.Start()
    End Sub

    ''' <summary>
    ''' Only acts after a connection has existed; the timer drops itself before reporting
    ''' ConnectionBreak, and DoStateChanged may then restart the worker.
    ''' </summary>
    Private Sub WatchTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WatchTimer.Tick
        If WasConnected Then
            If Not IsConnected Then
                If Not WatchTimer Is Nothing Then
                    WatchTimer.Stop()
                    WatchTimer = Nothing
                End If
                DoStateChanged(New TcpClientStateEventArgs(Server, TcpClientStates.ConnectionBreak, Nothing))
            End If
        End If
    End Sub
#End Region


    Public Sub New(ByVal TcpInfo As ITcpClientInfo)
        Me.New(TcpInfo, String.Empty)
    End Sub

    ''' <summary>
    ''' Creates the worker and job master but does not connect; callers start the connection with
    ''' Connect.
    ''' </summary>
    Public Sub New(ByVal TcpInfo As ITcpClientInfo, ByVal Text As String)
        Me.TcpInfo = TcpInfo
        Me.ConnectionTimeOut = 13
        Me.BGWork = New BWTcpClient(Me)
        Me.BGMaster = New BackGroundMaster("TcpClient")
    End Sub
    Public ReadOnly Property ServerName() As String
        Get
            Return TcpInfo.TcpURL
        End Get
    End Property

    Public ReadOnly Property PortNumber() As Integer
        Get
            Return TcpInfo.TcpPort
        End Get
    End Property
#Region "BG"
    Public Property IsStopped() As Boolean
        Get
            Return Me.mIsStopped
        End Get
        Set(ByVal Value As Boolean)
            ' False restarts a stopped client, True stops a running one; the state it already has
            ' changes nothing.
            If Me.mIsStopped AndAlso Not Value Then
                Me.ReStart()
            ElseIf Not Me.mIsStopped AndAlso Value Then
                Me.Stop()
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The same worker object is either run at once or handed to BGMaster at below-normal priority.
    ''' </summary>
    Public Sub Connect()
        If Not IsUseBGWork Then
            Me.BGWork.Start()
        Else
            BGMaster.Add(BGWork, System.Threading.ThreadPriority.BelowNormal)
        End If
    End Sub

    ''' <summary>
    ''' May first replace a dead worker, then raises a request flag and waits up to one second for
    ''' it to be cleared; on timeout it returns IsConnectedBW as it stands, which was reset to
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            CheckBGWorkAlive()
            IsConnectedRequest = True
            IsConnectedBW = False

            Dim Deadline As DateTime = Now.AddSeconds(1)
            Do Until Not IsConnectedRequest OrElse Now > Deadline
                [Do].WaitWithEvents(0.01)
            Loop
            Return IsConnectedBW
        End Get
    End Property

    Public ReadOnly Property IsBroadCasted() As Boolean
        Get
            Return (TcpInfo.BroadcastEventsTypeId > "")
        End Get
    End Property

#Region "Shared"
    ''' <summary>
    ''' Returns the first IPv4 address in the machine's own DNS host entry, or an empty string when
    ''' there is none or the lookup throws.
    ''' </summary>
    Public Shared Function GetMyDefaultIP() As String
        Try
            Dim strHostName As String = Environment.MachineName
            Dim ipe As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(strHostName)
            For Each addr As System.Net.IPAddress In ipe.AddressList
                If (addr.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork) Then
                    Return addr.ToString
                End If
            Next
        Catch ex As Exception

        End Try
        Return String.Empty
    End Function
#End Region


#Region "Start"
    Public Sub ReStart()
        ' A stopped client has no worker left that would see the flag.
        If mIsStopped Then ReStartBW() Else IsRestart = True
    End Sub

    ''' <summary>
    ''' Creates and connects a new worker unless a restart is already running or the client is
    ''' quitting; mIsStopped is cleared either way.
    ''' </summary>
    Friend Sub ReStartBW()
        If Me.OnRestart Then Return
        ' A worker that CheckBGWorkAlive replaces and connects is already the restart.
        Dim Worker As BWTcpClient = Me.BGWork
        CheckBGWorkAlive()
        OnRestart = True
        mIsStopped = False
        If Not Me.IsQuit AndAlso Not Me.IsQuitting Then
            ' The worker is Nothing once Quit has dropped it; a new one is created and connected.
            If Me.BGWork Is Nothing Then
                Log("Restarting on Fill")
                Me.BGWork = New BWTcpClient(Me)
                Me.Connect()

            ElseIf Me.BGWork Is Worker Then
                Log("Restarting new BG")
                ' Quits the old worker and clears the queued jobs before a fresh worker is queued,
                ' so the old worker neither keeps running nor is run again.
                Me.BGWork.Quit()
                Me.BGMaster.Clear()
                Me.BGWork = New BWTcpClient(Me)
                Me.Connect()
            End If
        End If
        OnRestart = False
    End Sub

    ''' <summary>
    ''' After the first connection, a worker that no longer stays alive is quit, replaced and
    ''' connected; without a worker nothing happens.
    ''' </summary>
    Private Sub CheckBGWorkAlive()
        If BGWork Is Nothing Then Return
        If IsFirstConnectDone AndAlso Not BGWork.IsStayAlive Then
            BGWork.Quit()
            BGWork = New BWTcpClient(Me)
            Connect()
        End If
    End Sub
#End Region

#Region "Stop"

    ''' <summary>
    ''' Asks the worker to quit without waiting or raising any state, and marks the client as
    ''' quitting so restarts are refused.
    ''' </summary>
    Public Sub BeginQuit()
        Log("TcpClient begin quit")
        If Not Me.BGWork Is Nothing Then
            Me.BGWork.Quit()
        End If
        IsQuitting = True
    End Sub

    ''' <summary>
    ''' Blocks the caller while the worker winds down, then reports Error after a timeout or Stop
    ''' otherwise.
    ''' </summary>
    Public Sub [Stop]()
        Me.mIsStopped = True
        Me.IsQuitting = True
        Me.IsQuit = True
        ' Setting a WithEvents field to Nothing detaches its Tick handler.
        WatchTimer = Nothing
        If StartTimer IsNot Nothing Then StartTimer.Stop()
        Log("TcpClient stopped")
        If Me.BGWork IsNot Nothing Then
            Me.BGWork.Quit()
            Me.BGMaster.Clear()
            ' Polls every 100 ms; with the default of 13 seconds this waits at most about 13
            ' seconds for the worker to finish executing.
            Dim TimeOut As DateTime = Now.AddSeconds(ConnectionTimeOut)
            Do While Me.BGWork.IsExecuting AndAlso TimeOut > Now
                System.Threading.Thread.Sleep(100)
            Loop
        End If
        If IsTimeOut Then
            IsTimeOut = False
            If BGWork IsNot Nothing Then
                DoStateChanged(New TcpClientStateEventArgs(Server, TcpClientStates.Error, BGWork.Ex))
            Else
                DoStateChanged(New TcpClientStateEventArgs(Server, TcpClientStates.Error, New Exception("TcpClientError")))
            End If

        Else
            DoStateChanged(New TcpClientStateEventArgs(Server, TcpClientStates.Stop, Nothing))
        End If
        ' Clearing the quit flags lets a later ReStart run, while mIsStopped stays True until
        ' then.
        IsQuitting = False
        IsQuit = False
    End Sub

    ''' <summary>
    ''' Stop runs first and reports Stop or Error, so handlers see that state before Quit.
    ''' </summary>
    Public Sub Quit()
        Log("TcpClient quit")
        Me.Stop()
        Me.IsQuit = True
        WatchTimer = Nothing
        ' Cleared before the Quit notification, so its arguments and the stored Server are
        ' Nothing.
        Server = Nothing
        If Not Me.BGWork Is Nothing Then
            Me.BGWork.Quit()
            Me.BGMaster.Clear()
            Dim TimeOut As DateTime = Now.AddSeconds(ConnectionTimeOut)
            Do While Me.BGWork.IsExecuting AndAlso TimeOut > Now
                System.Threading.Thread.Sleep(100)
            Loop
        End If
        DoStateChanged(New TcpClientStateEventArgs(Server, TcpClientStates.Quit, Nothing))
        Try
            ' Setting these WithEvents fields to Nothing also detaches the DoState and
            ' StateChanged handlers.
            Me.BGWork = Nothing
            Me.BGMaster = Nothing
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Shared"
    ''' <summary>
    ''' Empty and Disconnected share one text, and any state not listed falls back to its enum name.
    ''' </summary>
    Public Shared Function TcpStateText(ByVal State As TcpClientStates) As String
        Select Case State
            Case TcpClientStates.Empty, TcpClientStates.Disconnected
                Return [To].Language("nicht verbunden", _
                        "disconnesso", "disconnected")
            Case TcpClientStates.Initializing
                Return [To].Language("initialisieren", _
                            "inizializzare", "initializing")
            Case TcpClientStates.Initialized
                Return [To].Language("initialisiert", _
                            "inizializzato", "initialized")
            Case TcpClientStates.Connecting
                Return [To].Language("verbinden", _
                            "connettere", "connecting")
            Case TcpClientStates.Connected
                Return [To].Language("verbunden", _
                            "connesso", "connected")
            Case TcpClientStates.BCConnecting
                Return [To].Language("Meldungsserver verbinden", _
                            "connessione Broadcast Server", "connecting to Broadcast Server")
            Case TcpClientStates.BCConnected
                Return [To].Language("Meldungsserver verbunden", _
                            "Broadcast Server connesso", "Broadcast Server connected")
            Case TcpClientStates.ConnectionBreak
                Return [To].Language("Verbindung abgebrochen", _
                            "connessione interrotta", "connection breaked")
            Case TcpClientStates.Quit
                Return [To].Language("Verbindung schließen", _
                            "connessione chiusa", "connection closed")
            Case TcpClientStates.Error
                Return [To].Language("Verbindungs fehler", _
                            "Errore connessione", "Connection Error")
            Case TcpClientStates.BCError
                Return [To].Language("Fehler Meldungsserver", _
                            "Errore Broadcast Server", "Broadcast Server error")
            Case TcpClientStates.Stop
                Return [To].Language("angehalten", _
                "fermato", "stopped")
            Case Else
                Return State.ToString
        End Select
    End Function
#End Region

#Region "Logging"
    Private mIsLogging As Boolean
    ''' <summary>
    ''' Reads from TcpInfo when present and otherwise from the local field; the setter also forwards
    ''' to the server, whose IsConnected check can block for up to one second.
    ''' </summary>
    Public Property IsLogging() As Boolean
        Get
            If TcpInfo IsNot Nothing Then
                Return TcpInfo.IsLogging
            Else
                Return Me.mIsLogging
            End If
        End Get
        Set(ByVal Value As Boolean)
            Me.mIsLogging = Value
            If Not TcpInfo Is Nothing Then
                TcpInfo.IsLogging = Value
            End If
            If IsConnected AndAlso Not Server Is Nothing Then
                Server.IsLogging = Value
            End If
        End Set
    End Property

    Public Sub Log(ByVal Text As String)
        If Not Me.IsLogging Then Return
        Log(Text, String.Empty)
    End Sub

    ''' <summary>
    ''' Writes through TcpInfo's log file; both overloads skip all work while logging is off.
    ''' </summary>
    Public Sub Log(ByVal Text As String, ByVal Value As String)
        If Not Me.IsLogging Then Return
        TcpInfo.LogFile.Log(Text, Value)
    End Sub


#End Region
End Class
End Namespace
