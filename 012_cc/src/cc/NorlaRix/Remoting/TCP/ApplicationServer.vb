' Hosts the server-side session state for TCP clients: it logs identities in and out and queues
' per-identity data items that clients collect by polling. Login, Logout, Hold, GetDatas and the
' SetData overloads all work on one lazily created Identities collection. A global Datas list
' holds data shared by everyone. Shutdown and down messages are kept as fields that Login and
' GetDatas check first. Each state change raises a Before event whose Cancel flag can veto it,
' then an After event when the change goes through.
Imports cc.NorlaRix.Threading
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Net.Sockets

Namespace cc.NorlaRix.Remoting.TCP
''' <summary>
''' Derived servers subscribe to the Protected Friend events. A background watcher is registered
''' only by the public constructors.
''' </summary>
<Serializable()> _
Public MustInherit Class ApplicationServer
    Inherits TcpServer
    ''' <summary>
    ''' Set only by the protected constructor, which skips creating the background watcher.
    ''' </summary>
    Protected Friend IsNotServed As Boolean

    Public ReadOnly DefaultPort As Integer
    Public TimerFireSeconds As Integer = 6
    Public TimeOutUserHoldSecs As Integer = 30
    Protected Friend TimeOutMessageMins As Integer = 3
    Protected Friend TimeOutShutDownMins As Integer = 2
    ''' <summary>
    ''' Holds the watcher worker that the two-argument constructor adds. Quit clears it.
    ''' </summary>
    Friend BackgroundMaster As BackGroundMaster = New BackGroundMaster("ApplicationServer")

    Public Class ApplicationServerGetDatasEventArgs
        Inherits EventArgs
        Public ReadOnly Identity As Identity
        Public ReadOnly Datas As TcpDatas
        ''' <summary>
        ''' False by default, so GetDatas clears the identity's queued data after delivery unless a
        ''' handler sets this to True.
        ''' </summary>
        Public HoldDatas As Boolean

        ''' <summary>
        ''' Datas is taken from the identity when the args are built, so handlers see the same queue
        ''' that GetDatas copies and may later clear.
        ''' </summary>
        Public Sub New(ByVal Identity As Identity)
            Me.Identity = Identity
            datas = Identity.Datas
        End Sub
    End Class

    Public Class ApplicationServerGetDatasBeforeEventArgs
        Inherits ApplicationServerGetDatasEventArgs
        ''' <summary>
        ''' A handler sets this to stop GetDatas from returning the identity's data. The data is
        ''' still cleared unless HoldDatas is also set.
        ''' </summary>
        Public Cancel As Boolean

        Public Sub New(ByVal Identity As Identity)
            MyBase.New(Identity)
        End Sub
    End Class

    Public Class ApplicationServerSetDataEventArgs
        Inherits EventArgs
        Public ReadOnly Identity As Identity
        Public ReadOnly Data As TcpData

        Public Sub New(Identity As Identity, Data As TcpData)
            Me.Identity = Identity
            Me.Data = Data
        End Sub
    End Class

    Public Class ApplicationServerSetDataBeforeEventArgs
        Inherits ApplicationServerSetDataEventArgs
        ''' <summary>
        ''' A handler sets this to keep the value out of the identity's queue, and SetData then
        ''' returns False.
        ''' </summary>
        Public Cancel As Boolean

        Public Sub New(Identity As Identity, Data As TcpData)
            MyBase.New(Identity, Data)
        End Sub
    End Class

    Protected Friend Event BeforeLogin(ByVal sender As Object, ByVal e As IdentityBeforeEventArgs)
    Protected Friend Event AfterLogin(ByVal sender As Object, ByVal e As IdentityEventArgs)
    Protected Friend Event BeforeLogout(ByVal sender As Object, ByVal e As IdentityBeforeEventArgs)
    Protected Friend Event AfterLogout(ByVal sender As Object, ByVal e As IdentityEventArgs)
    Protected Friend Event BeforeGetDatas(ByVal sender As Object, ByVal e As ApplicationServerGetDatasBeforeEventArgs)
    Protected Friend Event AfterGetDatas(ByVal sender As Object, ByVal e As ApplicationServerGetDatasEventArgs)
    Protected Friend Event BeforeSetData(ByVal sender As Object, ByVal e As ApplicationServerSetDataBeforeEventArgs)
    Protected Friend Event AfterSetData(ByVal sender As Object, ByVal e As ApplicationServerSetDataEventArgs)
    Protected Friend Event TimerTick(ByVal sender As Object, ByVal e As EventArgs)


    Private mIdentities As Identities
    ''' <summary>
    ''' One shared success result is returned by Login and Hold on every call, so callers must not
    ''' change it.
    ''' </summary>
    Private OkResult As TcpResult = New TcpResult
    Private mNoLoginResult As TcpResult
    Private mNoEventResult As TcpResult

    ''' <summary>
    ''' Defaults to port 0 and a six-second timer.
    ''' </summary>
    Public Sub New()
        Me.New(0, 6)
    End Sub

    Public Sub New(ByVal DefaultPort As Integer, ByVal TimerFireSeconds As Integer)
        Me.DefaultPort = DefaultPort
        Me.TimerFireSeconds = TimerFireSeconds
        ' The watcher is created with a reference back to this server and added at below-normal
        ' thread priority.
        Dim VarAppServerBG As New ApplicationServerBG(Me)
        VarAppServerBG.Action = ApplicationServerBGActions.Watcher
        Me.BackgroundMaster.Add(VarAppServerBG, Global.System.Threading.ThreadPriority.BelowNormal)
    End Sub

    ''' <summary>
    ''' DefaultPort stays 0 and TimerFireSeconds keeps its initializer value of 6.
    ''' </summary>
    Protected Friend Sub New(ByVal IsNotServed As Boolean)
        Me.isNotServed = IsNotServed
    End Sub

    Public Function Login(ByVal Identity As Identity) As TcpResult
        ' A pending shutdown wins over a down message. Either one refuses the login before
        ' BeforeLogin is raised, and the result carries the message object in ReturnObject.
        If mShutDownMessage IsNot Nothing Then
            Dim ShutDownResult As New TcpResult(TcpResultTypes.Failed, mShutDownMessage.Text)
            ShutDownResult.Reason = TcpResultReasons.ShutDown
            ShutDownResult.ReturnObject = mShutDownMessage
            My.ServerMaster.Log("Login", "S1")
            Return ShutDownResult
        ElseIf mDownMessage IsNot Nothing Then
            Dim DownResult As New TcpResult(TcpResultTypes.Failed, mDownMessage.Text)
            DownResult.Reason = TcpResultReasons.DownMessage
            DownResult.ReturnObject = mDownMessage
            My.ServerMaster.Log("Login", "S2")
            Return DownResult
        End If
        ' The same args object goes to AfterLogin, so handlers can compare what BeforeLogin saw.
        Dim e As New IdentityBeforeEventArgs(Identity)
        RaiseEvent BeforeLogin(Me, e)
        If Not e.Cancel Then
            Identities.Login(Identity)
            My.ServerMaster.Log("Login", Identity.Text)
            My.ServerMaster.Log("Me.Identities", Me.Identities.Count)
            My.ServerMaster.Log("Me.IdentitiesText", Me.Identities.ToString)
            Log("Logged in", Identity.Text)
            RaiseEvent AfterLogin(Me, e)
            Return OkResult
        Else
            Log("LogIn canceled", Identity.Text)
            ' A cancelled login returns the cached EventDriven failure and logs the identity text.
            Return NoEventResult()
        End If
    End Function

    Public Function IsLogedIn(ByVal Name As String) As Boolean
        Return Identities.Contains(Name)
    End Function

    ''' <summary>
    ''' An unknown name returns the NoLogin failure without raising any event. A known name is
    ''' removed only if BeforeLogout does not cancel.
    ''' </summary>
    Public Function Logout(ByVal Name As String) As TcpResult
        Dim VarIdentity As Identity = Identities.Item(Name)
        If VarIdentity IsNot Nothing Then
            Log("Logout " & Name, VarIdentity.ComputerName)
            Dim e As New IdentityBeforeEventArgs(VarIdentity)
            RaiseEvent BeforeLogout(Me, e)
            If Not e.Cancel Then
                Identities.Remove(VarIdentity)
                Log("Logged out", VarIdentity.Text)
                ' This clears only the local reference. AfterLogout still gets the identity
                ' through e.
                VarIdentity = Nothing
                RaiseEvent AfterLogout(Me, e)
                Return New TcpResult
            Else
                Return NoEventResult()
            End If
        Else
            Log("Logout - Identity is nothing", Name)
            Return NoLoginResult()
        End If
    End Function

    ''' <summary>
    ''' Lets callers check for sessions without forcing the lazy collection in Identities to be
    ''' created.
    ''' </summary>
    Public ReadOnly Property HasIdentities As Boolean
        Get
            Return mIdentities IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property Identities As Identities
        Get
            If mIdentities Is Nothing Then mIdentities = New Identities(Me)
            Return mIdentities
        End Get
    End Property

    ''' <summary>
    ''' A keep-alive call: it stamps the identity's RefreshTime with the current time. An unknown
    ''' name returns the NoLogin failure.
    ''' </summary>
    Public Function Hold(ByVal Name As String) As TcpResult
        Dim VarIdentity As Identity = Identities.Item(Name)
        If VarIdentity Is Nothing Then
            Return NoLoginResult()
        Else
            VarIdentity.RefreshTime = Now
            Return OkResult
        End If
    End Function

    ''' <summary>
    ''' Built on first use and then reused, like NoEventResult.
    ''' </summary>
    Private Function NoLoginResult() As TcpResult
        If mNoLoginResult Is Nothing Then
            mNoLoginResult = New TcpResult(TcpResultTypes.Failed, TcpResultReasons.Login, "The user is not logged in")
        End If
        Return mNoLoginResult
    End Function

    Private Function NoEventResult() As TcpResult
        If mNoEventResult Is Nothing Then
            mNoEventResult = New TcpResult(TcpResultTypes.Failed, TcpResultReasons.EventDriven, "Operation canceled from BeforeEvent")
        End If
        Return mNoEventResult
    End Function

    Private mDatas As TcpDatas
    Public ReadOnly Property Datas As TcpDatas
        Get
            If mDatas Is Nothing Then
                mDatas = New TcpDatas
            End If
            Return mDatas
        End Get
    End Property

    Public Function GetDataCount() As Integer
        Return Datas.Count
    End Function

    ''' <summary>
    ''' If Add throws, the empty Catch falls through and the function returns Boolean's default of
    ''' False.
    ''' </summary>
    Public Function SetGlobalData(ByVal Value As TcpData) As Boolean
        Try
            Datas.Add(Value)
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' This lookup and the ones below swallow any exception from the global Datas list. They return
    ''' Nothing or False instead, so a failure looks the same as "not found".
    ''' </summary>
    Public Function GetDataByName(ByVal ValueName As String) As TcpData
        Try
            Return Datas.GetDataByName(ValueName)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetDataByValueType(ByVal ValueType As String) As TcpData
        Try
            Return Datas.GetDataByValueType(ValueType)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetDatasByValueType(ByVal ValueType As String) As TcpDatas
        Try
            Return Datas.GetDatasByValueType(ValueType)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function RemoveDataByName(ByVal ValueName As String) As Boolean
        Try
            Return Datas.Remove(ValueName)
        Catch ex As Exception

        End Try
        Return False
    End Function

    Public Function HasDataByValueName(ByVal ValueName As String) As Boolean
        Try
            Return Datas.HasDataByValueName(ValueName)
        Catch ex As Exception

        End Try
        Return False
    End Function

    Public Function HasDataByValueType(ByVal ValueType As String) As Boolean
        Try
            Return Datas.HasDataByValueType(ValueType)
        Catch ex As Exception

        End Try
        Return False
    End Function

    Public Function RemoveDatasByValueType(ByVal ValueType As String) As Boolean
        Try
            Return Datas.RemoveDatasByValueType(ValueType)
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' A polling call that never throws. An exception's message replaces Text, and any items
    ''' already added stay in the result. Text records which branch ran, for diagnostics.
    ''' </summary>
    Public Function GetDatas(ByVal Name As String) As TcpDatas
        Dim r As New TcpDatas
        Try
            If mShutDownMessage IsNot Nothing Then
                'Only Shut down message will be sent when mShutDownMessage is not nothing in Login
                r.Add(New TcpData(TcpDataTypes.Message, mShutDownMessage))
                r.Text = "ShutDownMsg"
            Else
                ' A down message is sent ahead of the identity's data without blocking it. For
                ' example, with a down message and two queued items, the result holds three
                ' entries and Text is "HasResult".
                If mDownMessage IsNot Nothing Then
                    r.Add(New TcpData(TcpDataTypes.Message, mDownMessage))
                End If
                Dim VarIdentity As Identity = Identities.Item(Name)
                If VarIdentity IsNot Nothing AndAlso VarIdentity.HasDatas Then
                    Dim GetDatasArgs As New ApplicationServerGetDatasBeforeEventArgs(VarIdentity)
                    RaiseEvent BeforeGetDatas(Me, GetDatasArgs)
                    If Not GetDatasArgs.Cancel Then
                        r.AddRange(VarIdentity.Datas)
                        r.Text &= "HasResult"
                        RaiseEvent AfterGetDatas(Me, GetDatasArgs)
                    Else
                        r.Text &= "Event Canceled FOR Id " & VarIdentity.Name
                    End If
                    ' This runs whether or not the event was cancelled, so a cancelled fetch still
                    ' drops the queue unless HoldDatas was set.
                    If Not GetDatasArgs.HoldDatas Then
                        VarIdentity.ClearDatas()
                    End If
                Else
                    If VarIdentity IsNot Nothing Then
                        r.Text &= "No Data for Id " & VarIdentity.Name
                    Else
                        ' Text reports the unknown name and the current identity count, which
                        ' helps tell a lost session from an idle one.
                        r.Text &= "Id is nothing: " & Name & ", IdentitysCount= " & Identities.Count
                    End If
                End If
            End If
        Catch ex As Exception
            r.Text = ex.Message
        End Try
        Return r
    End Function

    ''' <summary>
    ''' Broadcasts one value to every logged-in identity through the per-identity SetData. It
    ''' returns the comma-joined names of identities that accepted it. Each accepting identity's
    ''' Text also gets a "Count n" entry for its queue size.
    ''' </summary>
    Public Function SetData(ByVal Value As TcpData) As String
        Dim r As String = String.Empty
        For Each VarIdentity As Identity In Identities
            If SetData(VarIdentity, Value) Then
                cc.Add.CommaValue(r, VarIdentity.Name)
                cc.Add.CommaValue(VarIdentity.Text, "Count " & VarIdentity.Datas.Count)
            End If
        Next
        Return r
    End Function

    ''' <summary>
    ''' Only identities whose names appear in Names receive the value. Names with no logged-in
    ''' identity are ignored.
    ''' </summary>
    Public Sub SetData(ByVal Names As IdentityNames, ByVal Value As TcpData)
        For Each VarIdentity As Identity In Identities
            If Names.Contains(VarIdentity.Name) Then
                SetData(VarIdentity, Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each identity gets every item in order. Each item goes through BeforeSetData separately, so
    ''' a handler can refuse some items and accept others.
    ''' </summary>
    Public Sub SetDatas(ByVal Value As TcpDatas)
        For Each VarIdentity As Identity In Identities
            For Each VarData As TcpData In Value
                SetData(VarIdentity, VarData)
            Next
        Next
    End Sub

    Public Sub SetDatas(ByVal Names As IdentityNames, ByVal Value As TcpDatas)
        For Each VarIdentity As Identity In Identities
            If Names.Contains(VarIdentity.Name) Then
                For Each VarData As TcpData In Value
                    SetData(VarIdentity, VarData)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every SetData overload ends here. It raises BeforeSetData and queues the value only if no
    ''' handler cancels.
    ''' </summary>
    Public Function SetData(ByVal Identity As Identity, ByVal Value As TcpData) As Boolean
        Dim eArgs As New ApplicationServerSetDataBeforeEventArgs(Identity, Value)
        RaiseEvent BeforeSetData(Me, eArgs)
        If Not eArgs.Cancel Then
            Identity.Datas.Add(Value)
            RaiseEvent AfterSetData(Me, eArgs)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Exceptions thrown by TimerTick handlers are swallowed so they do not reach the caller.
    ''' </summary>
    Friend Sub DoTimerTick()
        Try
            RaiseEvent TimerTick(Me, New EventArgs)
        Catch ex As Exception

        End Try
    End Sub

    Private mDownMessage As Message
    Private mShutDownMessage As Message
    ''' <summary>
    ''' Passing Nothing removes the down message. A non-null message is added to every GetDatas
    ''' result and blocks new logins.
    ''' </summary>
    Public Sub DownMessage(ByVal Message As Message)
        mDownMessage = Message
    End Sub

    ''' <summary>
    ''' Once set, Login refuses every identity and GetDatas returns only this message until
    ''' ClearShutDown is called.
    ''' </summary>
    Public Sub ShutDown(ByVal Message As Message)
        mShutDownMessage = Message
    End Sub

    ''' <summary>
    ''' Clears the down message as well as the shutdown message, so both blocks are lifted together.
    ''' </summary>
    Public Sub ClearShutDown()
        mShutDownMessage = Nothing
        mDownMessage = Nothing
    End Sub

    ''' <summary>
    ''' Clears the identities and the background workers. Cached results, global data and messages
    ''' are left as they are.
    ''' </summary>
    Public Sub Quit()
        Identities.Clear()
        BackGroundMaster.Clear()
    End Sub
End Class
End Namespace
