' Defines the contracts of the TCP remoting layer: broadcast messaging, service control and
' installation data, the broadcasting server, client and service configuration, and lifecycle
' hooks. ITcpBCServer extends ITcpServer, so every broadcasting server also exposes the
' connection, logging and application-id members. IBroadcaster reports arrivals through
' MessageArrivedHandler, declared at the end, which passes the event args together with the target
' identities.
Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Remoting.TCP

    Public Interface IBroadcastEventArgs
        ReadOnly Property EventId As BroadcastEventIds
        ReadOnly Property SerializedClass As Byte()
        Property Tag As Object
        ReadOnly Property [Class] As Object
    End Interface

    Public Interface IBroadcaster
        Sub SendBroadcastMessage(ByVal e As IBroadcastEventArgs)
        ''' <summary>
        ''' The overload with Destinations addresses the listed identities. The one-argument
        ''' overload leaves the choice of targets to the implementation.
        ''' </summary>
        Sub SendBroadcastMessage(ByVal e As IBroadcastEventArgs, ByVal Destinations As Identities)
        Event MessageArrived As MessageArrivedHandler
    End Interface

    ''' <summary>
    ''' This is a separate type from the WinService IServiceEditor, because the two live in
    ''' different namespaces. Here the state events use ServiceEditor argument types and are split
    ''' into a changing notification and a changed notification.
    ''' </summary>
    Public Interface IServiceEditor
        ReadOnly Property ServiceStatus As ServiceStates
        Function StartService() As ServiceStates
        Function StopService() As ServiceStates
        Event StateChanging(ByVal Sender As Object, ByVal e As ServiceEditor.ServiceEditorBeforeArgs)
        Event StateChanged(ByVal Sender As Object, ByVal e As ServiceEditor.ServiceEditorArgs)
    End Interface

    Public Interface IServiceInstallerInfo
        ReadOnly Property Account As System.ServiceProcess.ServiceAccount
        ReadOnly Property UserName As String
        ReadOnly Property PassWord As String
        ReadOnly Property DisplayName As String
        ReadOnly Property ServiceName As String
        ReadOnly Property HelpText As String
        ReadOnly Property StartType As System.ServiceProcess.ServiceStartMode
        ReadOnly Property AfterInstallAction As AfterInstallActions
    End Interface

    Public Interface ITcpBCServer
        Inherits ITcpServer

        Function Login(ByVal Identity As Identity) As Message
        Sub Logout(ByVal Name As String)
        ReadOnly Property Identities As Identities
        Function GetDatas(ByVal Name As String) As TcpDatas
        Sub SetData(ByVal Value As TcpData)
        ''' <summary>
        ''' The SetData and SetDatas overloads that take IdentityNames narrow the data to the named
        ''' identities. The overloads without it give the implementation no target list.
        ''' </summary>
        Sub SetData(ByVal Names As IdentityNames, ByVal Value As TcpData)
        Sub SetDatas(ByVal Value As TcpDatas)
        Sub SetDatas(ByVal Names As IdentityNames, ByVal Value As TcpDatas)
        Property BCEventWrapper As BroadcastEventWrapper
        Function Hello(ByVal Identity As Identity) As Boolean
        Function Hello(ByVal Name As String) As Boolean
    End Interface

    Public Interface ITcpClientInfo
        Property Identity As Identity
        Property TcpURL As String
        Property TcpPort As Integer
        Property WellKnownType As System.Type
        Property WellKnownTypeId As String
        Property BroadcastEventsType As System.Type
        Property BroadcastEventsTypeId As String
        Property NeedRemoting As Boolean
        Property IsLogging As Boolean
        ReadOnly Property LogFile As cc.NorlaRix.Data.LogFile
    End Interface

    Public Interface ITcpServer
        Property IsConnected As Boolean
        Property IsLogging As Boolean
        Sub SetAppId(ByVal Domain As String, ByVal AppId As String)
    End Interface

    Public Interface ITcpServiceInfo
        ReadOnly Property TCPPort As Integer
        ReadOnly Property WithBroadcastEvents As Boolean
        ReadOnly Property WellKnownTypes As Hashtable
        ReadOnly Property LogFileName As String
        ReadOnly Property LogWithTime As Boolean
        Property Listener As ITcpServiceListener
    End Interface

    ''' <summary>
    ''' Declares paired Before and After hooks for start, down, pause and continue. The interface
    ''' enforces no call order, so that order is up to the code that calls it.
    ''' </summary>
    Public Interface ITcpServiceListener
        Sub BeforeStart()
        Sub BeforeDown()
        Sub BeforePause()
        Sub BeforeContinue()
        Sub AfterStart()
        Sub AfterDown()
        Sub AfterPause()
        Sub AfterContinue()
    End Interface

    Public Interface ITcpSettings
        Property ServerName As String
        Property PortNumber As Integer
        Property IsLogging As Boolean
        Property IsServerMode As Boolean
        Function TestConnection() As TcpConnectionStates
        ''' <summary>
        ''' FromBox takes the settings from a DataBox and ToBox returns them in one, so the settings
        ''' can be stored and restored as a box.
        ''' </summary>
        Sub FromBox(ByVal Box As DataBox)
        Function ToBox() As DataBox
    End Interface

    Public Delegate Sub MessageArrivedHandler(ByVal e As IBroadcastEventArgs, ByVal Destinations As Identities)
End Namespace
