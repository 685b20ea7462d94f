Imports System.Runtime.Remoting

Namespace cc.NorlaRix.Remoting.TCP
  ''' <summary>
  ''' What a TcpService publishes: its port, the well-known objects (id and type), whether a
  ''' Broadcaster goes beside them, and its log.
  ''' </summary>
  Public Class TcpServiceInfo
    Implements ITcpServiceInfo

    ''' <summary>
    ''' The ids that TcpClientInfo.WellKnownTypeId and BroadcastEventsTypeId name by default.
    ''' </summary>
    Public Const ApplicationServerId As String = "ApplicationServer"
    Public Const BroadcasterId As String = "Broadcaster"

    Private ReadOnly mTCPPort As Integer
    Private ReadOnly mWithBroadcastEvents As Boolean
    Private ReadOnly mWellKnownTypes As New Hashtable

    ''' <summary>
    ''' A TcpApplicationServer on the settings' port.
    ''' </summary>
    Public Sub New(ByVal Settings As ITcpSettings, ByVal WithBroadcastEvents As Boolean)
      mTCPPort = Settings.PortNumber
      mWithBroadcastEvents = WithBroadcastEvents
      mWellKnownTypes(ApplicationServerId) = GetType(TcpApplicationServer)
      If Settings.IsLogging Then LogFileName = cc.NorlaRix.Application.LogDir.File("TcpService.Log").LongName
    End Sub

    Public ReadOnly Property TCPPort() As Integer Implements ITcpServiceInfo.TCPPort
      Get
        Return mTCPPort
      End Get
    End Property

    Public ReadOnly Property WithBroadcastEvents() As Boolean Implements ITcpServiceInfo.WithBroadcastEvents
      Get
        Return mWithBroadcastEvents
      End Get
    End Property

    Public ReadOnly Property WellKnownTypes() As Hashtable Implements ITcpServiceInfo.WellKnownTypes
      Get
        Return mWellKnownTypes
      End Get
    End Property

    Private mLogFileName As String = ""
    Public Property LogFileName() As String Implements ITcpServiceInfo.LogFileName
      Get
        Return mLogFileName
      End Get
      Set(ByVal Value As String)
        mLogFileName = Value
      End Set
    End Property

    Private mLogWithTime As Boolean = True
    Public Property LogWithTime() As Boolean Implements ITcpServiceInfo.LogWithTime
      Get
        Return mLogWithTime
      End Get
      Set(ByVal Value As Boolean)
        mLogWithTime = Value
      End Set
    End Property

    Private mListener As ITcpServiceListener
    Public Property Listener() As ITcpServiceListener Implements ITcpServiceInfo.Listener
      Get
        Return mListener
      End Get
      Set(ByVal Value As ITcpServiceListener)
        mListener = Value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' Hosts the well-known objects of an ITcpServiceInfo on a TcpChannel of its port, as a
  ''' Windows service (OnStart, OnStop, OnPause, OnContinue) or in a program (StartServer,
  ''' StopServer). The listener hears of each step before and after it.
  ''' </summary>
  Public Class TcpService
    Inherits System.ServiceProcess.ServiceBase

    Public ReadOnly Info As ITcpServiceInfo
    Private Channel As Channel
    Private ReadOnly Published As New Hashtable
    Private mBroadcaster As Broadcaster

    Public Sub New(ByVal Info As ITcpServiceInfo)
      Me.Info = Info
      Me.ServiceName = "NorlaRix.TcpService"
      Me.CanPauseAndContinue = True
    End Sub

    ''' <summary>
    ''' The published object of a well-known id.
    ''' </summary>
    Public ReadOnly Property Server(ByVal WellKnownTypeId As String) As MarshalByRefObject
      Get
        Return CType(Published(WellKnownTypeId), MarshalByRefObject)
      End Get
    End Property

    Public Sub StartServer()
      If Info.Listener IsNot Nothing Then Info.Listener.BeforeStart()
      Publish()
      OpenChannel()
      If Info.Listener IsNot Nothing Then Info.Listener.AfterStart()
    End Sub

    Public Sub StopServer()
      If Info.Listener IsNot Nothing Then Info.Listener.BeforeDown()
      CloseChannel()
      For Each Entry As DictionaryEntry In Published
        If TypeOf Entry.Value Is ApplicationServer Then CType(Entry.Value, ApplicationServer).Quit()
        RemotingServices.Disconnect(CType(Entry.Value, MarshalByRefObject))
      Next
      Published.Clear()
      mBroadcaster = Nothing
      If Info.Listener IsNot Nothing Then Info.Listener.AfterDown()
    End Sub

    Private Sub Publish()
      Dim LogFile As Data.LogFile = Nothing
      If Info.LogFileName > "" Then
        LogFile = New Data.LogFile(Info.LogFileName, If(Info.LogWithTime, Data.LogFile.LogFileTypes.LogTime, Data.LogFile.LogFileTypes.LogText))
      End If
      If Info.WithBroadcastEvents Then
        mBroadcaster = New Broadcaster With {.LogFile = LogFile}
        RemotingServices.Marshal(mBroadcaster, TcpServiceInfo.BroadcasterId)
        Published(TcpServiceInfo.BroadcasterId) = mBroadcaster
      End If
      For Each Entry As DictionaryEntry In Info.WellKnownTypes
        Dim Instance As MarshalByRefObject = CType(Activator.CreateInstance(CType(Entry.Value, Type)), MarshalByRefObject)
        If TypeOf Instance Is TcpServer AndAlso LogFile IsNot Nothing Then
          CType(Instance, TcpServer).LogFile = LogFile
          CType(Instance, TcpServer).IsLogging = True
        End If
        If TypeOf Instance Is TcpApplicationServer Then CType(Instance, TcpApplicationServer).Broadcaster = mBroadcaster
        RemotingServices.Marshal(Instance, CStr(Entry.Key))
        Published(Entry.Key) = Instance
      Next
    End Sub

    Private Sub OpenChannel()
      Channel = New Channel(Info.TCPPort)
      System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(Channel.h, False)
    End Sub

    Private Sub CloseChannel()
      If Channel Is Nothing Then Return
      Channel.h.StopListening(Nothing)
      System.Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(Channel.h)
      Channel = Nothing
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
      StartServer()
    End Sub

    Protected Overrides Sub OnStop()
      StopServer()
    End Sub

    ''' <summary>
    ''' A paused service keeps its sessions and takes no calls.
    ''' </summary>
    Protected Overrides Sub OnPause()
      If Info.Listener IsNot Nothing Then Info.Listener.BeforePause()
      CloseChannel()
      If Info.Listener IsNot Nothing Then Info.Listener.AfterPause()
    End Sub

    Protected Overrides Sub OnContinue()
      If Info.Listener IsNot Nothing Then Info.Listener.BeforeContinue()
      OpenChannel()
      If Info.Listener IsNot Nothing Then Info.Listener.AfterContinue()
    End Sub

  End Class
End Namespace
