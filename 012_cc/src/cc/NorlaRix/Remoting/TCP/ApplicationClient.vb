' Client side of a TCP connection to an application server: it logs one user in and out and
' forwards data, user-list and message requests to the server object. The server reference arrives
' through the StateChanged event. The Server property waits for that event for up to six seconds
' after construction. Each command first checks IsConnected and turns a missing connection into a
' localized Empty TcpResult, a not-connected message entry, Nothing or a default value. Most
' commands also swallow server exceptions. A successful Login starts a background watcher, which
' Logout and Quit clear, and cancelable Before events let handlers stop login, logout and data
' fetching.
Imports cc
Imports cc.NorlaRix
Imports cc.NorlaRix.Threading

Namespace cc.NorlaRix.Remoting.TCP
Public Class ApplicationClient

    Inherits TcpClient
    ''' <summary>
    ''' The user text is given to the base connection and also turned into the Identity whose Name
    ''' becomes UserName. Resetting EventReceived and stamping CreationTime here starts the
    ''' six-second window that Wait uses to wait for the server reference.
    ''' </summary>
    Sub New(UserText As String, TcpInfo As TcpClientInfo, IsUseBGWork As Boolean)
        MyBase.New(TcpInfo, UserText)
        Me.IsUseBGWork = IsUseBGWork
        Me.UserText = UserText
        mIdentity = New Identity(UserText)
        ' The broadcasts are filtered on the identity of the connection: the one that logs in.
        TcpInfo.Identity = mIdentity
        Me.UserName = mIdentity.Name
        EventReceived = False
        CreationTime = Now

    End Sub
    ''' <summary>
    ''' Proceeds only when the base connection is up and the server does not already list this user.
    ''' Being already logged in, a cancelled BeforeLogin, a Nothing result or a swallowed exception
    ''' all end at NotConnectedResult("Login"). Reading Server may block while Wait runs.
    ''' </summary>
    Public Function Login() As TcpResult
        If MyBase.IsConnected Then
            Try
                If Not Server.IsLogedIn(Me.UserName) Then
                    Dim Arg1 As New IdentityBeforeEventArgs(Identity)
                    RaiseEvent BeforeLogin(Me, Arg1)
                    If Not Arg1.Cancel Then
                        Log("Client LogIn", Identity.Name)
                        Dim Result As TcpResult = Server.Login(Identity)
                        If Result IsNot Nothing Then
                            Try
                                Dim s As String
                                s = Server.Identities.ToString()
                                My.ServerMaster.Log("AfterLogIn.Identitys3", mServer.Identities.ToString())
                            Catch ex As Exception
                                My.ServerMaster.Log("AfterLogIn. EX", ex.Message)
                            End Try
                            Log("After Client LogIn", Result.Type.ToString())
                            ' Only an Ok result counts as logged in. A non-Ok result is still
                            ' returned to the caller, and AfterLogin is still raised.
                            mIsLoggedIn = Result.Type = TcpResultTypes.Ok
                            If mIsLoggedIn Then mIsloggedOut = False
                            RaiseEvent AfterLogin(Me, Arg1)
                            ' The client's logging flag is pushed onto the server after each login
                            ' that returns a result.
                            Server.IsLogging = Me.IsLogging
                            If mIsLoggedIn Then
                                ' The watcher runs under BackgroundMaster at below-normal
                                ' priority. Logout and Quit remove it by clearing
                                ' BackgroundMaster.
                                Dim w As New ApplicationClientBG(Me)
                                w.Action = ApplicationClientBGActions.Watcher
                                Me.BackgroundMaster.Add(w, System.Threading.ThreadPriority.BelowNormal)
                            End If
                            Return Result
                        Else
                            Log("After Client LogIn - Result is nothing")
                        End If
                    Else
                        Log("Client LogIn cancelled", Identity.Name)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        Return NotConnectedResult("Login")
    End Function
    ''' <summary>
    ''' Returns an empty TcpResult on success and the server result when the server reports a
    ''' failure. All other paths, including a cancelled BeforeLogout, set the logged-out flag and
    ''' return NotConnectedResult.
    ''' </summary>
    Public Function Logout() As TcpResult
        Log("LogOut", UserText)
        If IsConnected Then
            Try
                If Server.IsLogedIn(Me.UserName) Then
                    Dim Arg1 As New IdentityBeforeEventArgs(Identity)
                    RaiseEvent BeforeLogout(Me, Arg1)
                    If Not Arg1.Cancel Then
                        ' Background workers, including the login watcher, are cleared before the
                        ' server logout call, whatever that call returns.
                        BackgroundMaster.Clear()
                        Dim Result As TcpResult
                        Result = Server.Logout(Me.UserName)
                        ' The local flags change only on an Ok result. AfterLogout is raised
                        ' either way with the same args that BeforeLogout received.
                        If Result IsNot Nothing AndAlso Result.Type = TcpResultTypes.Ok Then
                            mIsLoggedIn = False
                            mIsloggedOut = True
                        End If
                        RaiseEvent AfterLogout(Me, Arg1)
                        If Result Is Nothing Then Exit Try
                        If Result.Type <> TcpResultTypes.Ok Then Return Result
                        Return New TcpResult
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        mIsloggedOut = True
        Return NotConnectedResult("Logout")
    End Function
    Private mIdentity As Identity
    Public ReadOnly Property Identity As Identity
        Get
            Return mIdentity
        End Get
    End Property
    Private mIsLoggedIn As Boolean
    Public ReadOnly Property IsLoggedIn As Boolean
        Get
            Return mIsLoggedIn
        End Get

    End Property
    Private mIsloggedOut As Boolean
    ReadOnly Property IsloggedOut As Boolean
        Get
            Return mIsloggedOut
        End Get

    End Property
    ''' <summary>
    ''' Returns the base connection state whether or not a login happened, so the data commands
    ''' below gate on the socket, not on login.
    ''' </summary>
    ReadOnly Property IsConnected As Boolean
        Get
            If mIsLoggedIn Then
                Return MyBase.IsConnected
            Else
                Return MyBase.IsConnected
            End If
        End Get

    End Property
    Friend ReadOnly Property IsBaseConnected As Boolean
        Get
            Return MyBase.IsConnected
        End Get

    End Property
    ''' <summary>
    ''' Default property, so client("SetData") yields a NotConnected Message from this identity that
    ''' carries the NotConnectedResult text for that action.
    ''' </summary>
    Default ReadOnly Property NotConnectedMessage(OfAction As String) As Message
        Get
            Return New Message(Identity, MessageTypes.NotConnected, NotConnectedResult(OfAction).Text)
        End Get
    End Property

    ''' <summary>
    ''' Logout runs first, while the server reference is still set. Afterwards mServer is cleared
    ''' but EventReceived stays True, so later reads of Server return Nothing without waiting until
    ''' another StateChanged supplies a server.
    ''' </summary>
    Public Overloads Sub Quit()
        Logout()
        MyBase.Quit()
        BackgroundMaster.Clear()
        mServer = Nothing
    End Sub
    ''' <summary>
    ''' This is the only place that sets mServer from outside. Setting EventReceived ends any Wait
    ''' loop in progress.
    ''' </summary>
    Private Sub ApplicationClient_StateChanged(Sender As Object, e As TcpClientStateEventArgs) Handles Me.StateChanged
        mServer = e.Server
        EventReceived = True
    End Sub
#Region "Befehle:  Clienten verwalten"
    ''' <summary>
    ''' May return Nothing when no StateChanged arrived within the window. When the client logs and
    ''' the server does not, the server is switched to the client's log file once.
    ''' </summary>
    Public ReadOnly Property Server As ApplicationServer
        Get
            If mServer Is Nothing Then
                My.ServerMaster.Log("ApplicationServer.Server Wait before", Now.ToString())
                Wait()
                My.ServerMaster.Log("ApplicationServer.Server Wait after", Now.ToString())
            End If
            Try
                If mServer IsNot Nothing AndAlso IsLogging AndAlso TcpInfo IsNot Nothing AndAlso Not mServer.IsLogging Then
                    mServer.LogFile = TcpInfo.LogFile
                    mServer.IsLogging = True
                End If
            Catch ex As Exception
                My.ServerMaster.Log("ApplicationServer.Server EX", ex.Message)
            End Try

            Return mServer
        End Get
    End Property
    Private mServer As ApplicationServer
    Private EventReceived As Boolean
    Private CreationTime As Date
    Private Sub Wait()
        If EventReceived Then Exit Sub
        With Me
            ' The deadline counts from construction, not from this call. A client created at
            ' 12:00:00 and first asking for Server at 12:00:04 waits at most about two more
            ' seconds, and one created more than six seconds earlier does not wait at all. Each
            ' pass calls cc.Do.WaitWithEvents(0.1).
            Do Until .EventReceived Or .CreationTime.AddSeconds(6) < Now
                cc.Do.WaitWithEvents(0.1)
            Loop

        End With
    End Sub
    ''' <summary>
    ''' Returns Nothing when not connected or when the server call throws.
    ''' </summary>
    Public Function GetIdentities() As Identities
        If IsConnected Then
            Try
                Return Server.Identities
            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' The modal form is filled and handed this client before it is shown. An empty TcpResult marks
    ''' success once the dialog closes.
    ''' </summary>
    Public Function ShowUsers() As TcpResult
        If IsConnected Then
            Using Form As New Tcp.IdentitiesForm
                With Form
                    .Fill()
                    .SetData(Me)
                    .ShowDialog()
                End With
            End Using
            Return New TcpResult
        End If
        Return NotConnectedResult("ShowUsers")

    End Function
    Public Function ShowUsersDialog() As TcpResult
        If IsConnected Then
            Using Form As New Tcp.IdentitiesUserForm
                With Form
                    .Fill()
                    .SetData(Me)
                    .ShowDialog()
                End With
            End Using
            Return New TcpResult
        End If
        Return NotConnectedResult("ShowUsersDialog")

    End Function
    Public Function ShowAdminDialog() As TcpResult
        If IsConnected() Then
            Using Form As New Tcp.IdentitiesAdminForm
                With Form
                    .Fill()
                    .SetData(Me)
                    .ShowDialog()
                End With
            End Using
            Return New TcpResult
        End If
        Return NotConnectedResult("ShowAdminDialog")

    End Function
    ''' <summary>
    ''' With no explicit Return on the failure paths, the function yields 0 when not connected or
    ''' when the server throws.
    ''' </summary>
    Public Function GetDataCount() As Integer
        If IsConnected() Then
            Try
                Return Server.GetDataCount()
            Catch ex As Exception
                Exit Try
            End Try
        End If
    End Function
#End Region

#Region "Error Behandlung"
    ''' <summary>
    ''' The text is the action name, a blank line, then the localized message chosen by
    ''' cc.To.Language from German, Italian and English, for example "Login", a blank line, then the
    ''' English sentence. The type is Empty, not Failed.
    ''' </summary>
    Public Function NotConnectedResult(OfAction As String) As TcpResult
        Dim S As String
        S = OfAction & vbCrLf & vbCrLf
        S = S & cc.To.Language("Das System ist nicht mit dem Applikations Server verbunden", "Il sistema non è collegato al Application Server", "The system is not connected to the application server")
        Return New TcpResult(TcpResultTypes.Empty, S)
    End Function
    Public Function NoPermissionResult() As TcpResult
        Return New TcpResult(TcpResultTypes.Failed, TcpResultReasons.Permission, cc.To.Language("Sie haben eingeschränkte Berechtigungen", "Avete permessi insufficienti", "You have insufficient permissions"))
    End Function
    ''' <summary>
    ''' Failed with reason EventDriven. GetDatas returns it, wrapped as data, when BeforeGetData
    ''' cancels.
    ''' </summary>
    Public Function NoEventResult() As TcpResult
        Return New TcpResult(TcpResultTypes.Failed, TcpResultReasons.EventDriven, "Operation canceled by beforeEvent")
    End Function
    Private mNoEventResultData As TcpData

    ''' <summary>
    ''' Built lazily once and then returned as the same instance every time, so every cancelled
    ''' GetDatas result holds one shared object.
    ''' </summary>
    Public Function NoEventResultData() As TcpData
        If mNoEventResultData Is Nothing Then
            mNoEventResultData = New TcpData(TcpDataTypes.Message, NoEventResult())
        End If
        Return mNoEventResultData
    End Function

#End Region

#Region "Befehle:  konkret Data"
    ''' <summary>
    ''' Unlike most commands here, exceptions become Failed results that carry the exception
    ''' message, and a False from the server becomes "Server returned false".
    ''' </summary>
    Public Function SetGlobalData(Value As TcpData) As TcpResult
        If IsConnected() Then
            Try
                If Server.SetGlobalData(Value) Then Return New TcpResult()

                Return New TcpResult(TcpResultTypes.Failed, "Server returned false")
            Catch ex As Exception
                Return New TcpResult(TcpResultTypes.Failed, ex.Message)
            End Try
        End If
        Return NotConnectedResult("SetData")

    End Function
    ''' <summary>
    ''' Each of these lookups returns Nothing when not connected or when the server throws.
    ''' </summary>
    Public Function GetDataByName(ValueName As String) As TcpData
        If IsConnected() Then
            Try
                Return Server.GetDataByName(ValueName)
            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return Nothing

    End Function

    Public Function GetDataByValueType(ValueType As String) As TcpData
        If IsConnected() Then
            Try
                Return Server.GetDataByValueType(ValueType)
            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return Nothing

    End Function
    Public Function GetDatasByValueType(ValueType As String) As TcpDatas
        If IsConnected() Then
            Try
                Return Server.GetDatasByValueType(ValueType)
            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' This and the Has* queries return False by default when not connected or when the server
    ''' throws.
    ''' </summary>
    Public Function RemoveDataByName(ValueName As String) As Boolean
        If IsConnected() Then
            Try
                Return Server.RemoveDataByName(ValueName)
            Catch ex As Exception
                Exit Try
            End Try
        End If
    End Function
    Public Function HasDataByValueName(ValueName As String) As Boolean
        If IsConnected() Then
            Try
                Return Server.HasDataByValueName(ValueName)
            Catch ex As Exception
                Exit Try
            End Try
        End If
    End Function

    Public Function HasDataByValueType(ValueType As String) As Boolean
        If IsConnected() Then
            Try
                Return Server.HasDataByValueType(ValueType)
            Catch ex As Exception
                Exit Try
            End Try
        End If
    End Function

#End Region


#Region "Befehle:  GetData / SetData"

    ''' <summary>
    ''' The function name doubles as the local result. A handler that throws in BeforeGetData is
    ''' reported by DoBeforeGetData and does not stop the fetch, so Cancel keeps whatever value it
    ''' had.
    ''' </summary>
    Public Function GetDatas() As TcpDatas
        If IsConnected() Then
            Try
                Dim EA As BeforeEventArgs
                EA = New BeforeEventArgs
                DoBeforeGetData(EA)
                If Not EA.Cancel Then
                    GetDatas = Server.GetDatas(Identity.Name)
                    ' A diagnostic is appended to the server's Text. For a user whose UserName and
                    ' identity name are both "a" and three returned entries, the appended line is
                    ' "a=a - ResultCount=3".
                    GetDatas.Text &= vbCrLf & UserName & "=" & Identity.Name & " - ResultCount=" & GetDatas.Count
                    DoAfterGetData(New TcpDatasEventArgs(GetDatas))
                    Return GetDatas
                Else
                    ' The cancelled case still returns a collection, with the single cached
                    ' NoEventResultData entry.
                    GetDatas = New TcpDatas
                    GetDatas.Add(NoEventResultData())

                    Return GetDatas
                End If
            Catch ex As Exception
                Log("ApplicationClient.GetDatas.FromServer.Ex", ex.Message)
                ' On an exception the collection is empty and its Text holds the exception
                ' message.
                Dim R As New TcpDatas
                R.Text = ex.Message
                Return R
            End Try
        End If
        Log("ApplicationClient.GetDatas.After", UserText)
        Log("ApplicationClient.GetDatas.IsLoggedIn", IsLoggedIn.ToString())
        ' When not connected, the collection has one NotConnected message entry, so callers can
        ' tell this case from the cancelled and exception cases by content.
        Dim R2 As New TcpDatas
        R2.Add(NotConnectedData("GetDatas"))
        Return R2

    End Function
#End Region


#Region "Befehle:  SetData / SetDatas"
    ''' <summary>
    ''' The server's reply string is extended with whether the identity was found on the server and
    ''' its data count. "ok" with a server identity holding 5 entries becomes "ok Id From Server:
    ''' 5". When the server has no such identity, the local Identity's count is used.
    ''' </summary>
    Public Function SetData(value As TcpData) As TcpResult
        If IsConnected() Then
            Try
                Dim S As String
                S = Server.SetData(value)
                Dim Id As Identity = Server.Identities(Identity.Name)
                If Id Is Nothing Then
                    S &= " No Id on Server"
                    Id = Identity
                Else
                    S &= " Id From Server"
                End If
                Return New TcpResult(TcpResultTypes.Ok, S & ": " & Id.Datas.Count)
            Catch ex As Exception
                Return New TcpResult(TcpResultTypes.Failed, ex.Message)
            End Try
        End If
        Return NotConnectedResult("SetData")
    End Function
    ''' <summary>
    ''' value.Type is logged before the connection check, so value must not be Nothing. A server
    ''' exception falls through to NotConnectedResult, which labels it as not connected.
    ''' </summary>
    Public Function SetData(Names As IdentityNames, value As TcpData) As TcpResult
        Log("SendData", value.Type.ToString)

        If IsConnected() Then
            Try
                Server.SetData(Names, value)
                Log("Success.Recs", Names.ToString())
                Return New TcpResult()
            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return NotConnectedResult("SetData.Names")
    End Function
    ''' <summary>
    ''' Both SetDatas overloads turn server exceptions into NotConnectedResult and return an empty
    ''' TcpResult on success.
    ''' </summary>
    Public Function SetDatas(Value As TcpDatas) As TcpResult
        If IsConnected() Then
            Try
                Server.SetDatas(Value)
                Return New TcpResult()
            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return NotConnectedResult("SetDatas")
    End Function
    Public Function SetDatas(Names As IdentityNames, Value As TcpDatas) As TcpResult
        If IsConnected() Then
            Try
                Server.SetDatas(Names, Value)
                Return New TcpResult()
            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return NotConnectedResult("SetDatas.Names")
    End Function
    Private Function NotConnectedData(OfAction As String) As TcpData
        Return New TcpData(TcpDataTypes.Message, NotConnectedMessage(OfAction))
    End Function
#End Region
#Region "Befehle:  RemoteAssistance"
    ''' <summary>
    ''' Sends a RemoteAssistance message from this identity to exactly one named identity. There is
    ''' no connection check, and any exception ends the call silently.
    ''' </summary>
    Public Sub SendRemoteAssistance(Name As String)
        Dim S As String = cc.To.Language("Der Administrator hat eine Remoteassistenz-Sitzung eingeleitet", "L'amministratore ha iniziato una sessione di supporto remoto", "The administrator has started a remote assistance session")
        Dim M As New Message(Identity, MessageTypes.RemoteAssistance, S)
        Dim DS As New TcpData(TcpDataTypes.Message, M)
        Dim NS As New IdentityNames
        NS.Add(Name)
        Try
            Server.SetData(NS, DS)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
#End Region

#Region "Show"
    ''' <summary>
    ''' Failed results are shown with the exclamation style. Every other type uses the default
    ''' style, with Text and Value passed through.
    ''' </summary>
    Public Sub ShowResult(Value As TcpResult)
        If Value.Type = TcpResultTypes.Failed Then
            cc.Do.Msg(Value.Text, Value.Value, MsgBoxStyle.Exclamation)
        Else
            cc.Do.Msg(Value.Text, Value.Value)
        End If

    End Sub
    ''' <summary>
    ''' Builds a header such as "Message from X  (14:05) for Y" in the selected language, with the
    ''' sender's OwnerText and the recipient's Text, and shows the message body under it.
    ''' </summary>
    Public Sub ShowMessage(Value As Message, ToIdentity As Identity)
        Dim S As String
        S = cc.To.Language("Nachricht von", "Messaggio da", "Message from") & " " & Value.OwnerText
        S &= "  (" & Value.Time.ToString("HH:mm") & ") "
        S &= cc.To.Language("an", "per", "for")
        S &= " " & ToIdentity.Text
        cc.Do.Msg(S, Value.Text)
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' The Before events carry IdentityBeforeEventArgs whose Cancel aborts the operation. Login and
    ''' Logout pass that same args object to the matching After event.
    ''' </summary>
    Public Event BeforeLogin(Sender As Object, e As IdentityBeforeEventArgs)
    Public Event AfterLogin(Sender As Object, e As IdentityEventArgs)
    Public Event BeforeLogout(Sender As Object, e As IdentityBeforeEventArgs)
    Public Event AfterLogout(Sender As Object, e As IdentityEventArgs)
    Public Event BeforeGetData(Sender As Object, e As BeforeEventArgs)
    Public Event AfterGetData(Sender As Object, e As TcpDatasEventArgs)
#End Region

#Region "Do Events"
    ''' <summary>
    ''' Exceptions thrown by handlers are shown through cc.Do.Msg instead of propagating into
    ''' GetDatas.
    ''' </summary>
    Public Sub DoBeforeGetData(e As BeforeEventArgs)
        Try
            RaiseEvent BeforeGetData(Me, e)
        Catch ex As Exception
            cc.Do.Msg("DoBeforeGetData", ex)
        End Try
    End Sub
    Public Sub DoAfterGetData(e As TcpDatasEventArgs)
        Try
            RaiseEvent AfterGetData(Me, e)
        Catch ex As Exception
            cc.Do.Msg("DoAfterGetData", ex)
        End Try
    End Sub
    Public TimeOutUserHoldSecs As Integer = 10
    Public TimerFireSeconds As Integer = 3
    Public TimeGetDataSeconds As Integer = 7
    ''' <summary>
    ''' Both values are set only in the constructor. UserName comes from the Identity built from
    ''' UserText, not from UserText directly.
    ''' </summary>
    Public ReadOnly UserText As String
    Public ReadOnly UserName As String

#End Region

#Region "Background"
    ''' <summary>
    ''' Holds the watcher added by Login. Logout clears it before the server call, and Quit clears
    ''' it again after the base Quit.
    ''' </summary>
    Friend BackgroundMaster As New BackGroundMaster("ApplicationClient")
#End Region
End Class
End Namespace
