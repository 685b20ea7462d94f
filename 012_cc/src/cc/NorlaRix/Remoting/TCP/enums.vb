' Declares the enumerations shared by the TCP remoting layer for result kinds and reasons, payload
' kinds, client and connection states, broadcast event ids, message kinds, service states and
' post-install actions. Every enum starts with Empty, which takes the value zero, so an unset
' field or a default value reads as Empty rather than as a real state.
Imports System
Imports System.Configuration.Install
Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Remoting.TCP
    Public Enum TcpResultTypes
        Empty
        Ok
        Failed
    End Enum

    Public Enum TcpResultReasons
        Empty
        Login
        DownMessage
        ShutDown
        Permission
        EventDriven
        ServiceStopped
        ''' <summary>
        ''' Error is bracketed because it is a Visual Basic keyword. Event, Stop and System below
        ''' are escaped the same way.
        ''' </summary>
        [Error]
    End Enum

    Public Enum TcpDataTypes
        Empty
        Message
        Task
        Action
        UserData
        [Event]
        Confirmation
    End Enum

    Public Enum TcpClientStates
        Empty
        Disconnected
        Initializing
        Initialized
        Connecting
        Connected
        BCConnecting
        BCConnected
        ConnectionBreak
        [Stop]
        Quit
        LogDebug
        [Error]
        BCError
    End Enum

    Public Enum BroadcastEventIds
        Empty
        [System]
        UserDefined
    End Enum

    Public Enum MessageTypes
        Empty
        Message
        NotConnected
        RemoteAssistance
        DownMessage
        ShutDown
    End Enum

    ''' <summary>
    ''' Friend limits the two background-action enums to this assembly, so they cannot appear in
    ''' public signatures.
    ''' </summary>
    Friend Enum ApplicationServerBGActions
        Empty
        Watcher
        CleanUsers
        CleanMessages
    End Enum

    Friend Enum ApplicationClientBGActions
        Empty
        Watcher
        GetData
        RefreshConnection
    End Enum

    Public Enum BCSystemArgTypes
        Empty
        Hello
        Login
        Logout
        Exception
        Godown
    End Enum

    Public Enum ConnectionStates
        Empty
        Connecting
        Connected
        Disconnected
    End Enum

    Public Enum TcpConnectionStates
        Empty
        ConfigFailed
        PingFailed
        PingReady
    End Enum

    Public Enum ServiceStates
        Empty
        Stopped
        Running
        ErrorOccured
    End Enum

    Public Enum AfterInstallActions
        Empty
        StartService
        OpenServices
    End Enum
End Namespace
