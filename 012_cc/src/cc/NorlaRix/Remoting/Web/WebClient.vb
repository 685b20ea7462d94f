Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Web.Services.Protocols
Imports cc.NorlaRix.Data
Imports System.Net.Security
Imports cc.NorlaRix.Remoting.Crypto
Imports cc.NorlaRix.Security.Crypt
Imports cc.NorlaRix.Remoting.MSProtocol
Imports cc.NorlaRix.Remoting.Proxy
Imports cc.NorlaRix.Text
Imports cc.NorlaRix.Compression
Imports cc.NorlaRix.Remoting
Imports cc.NorlaRix.Remoting.Update

Namespace cc.NorlaRix.Remoting.Web
''' <summary>
''' Client for a web service that reaches the server only through late-bound calls on WS. It
''' authenticates with a salt-and-hash handshake and then moves files between local folders and
''' server folders, either whole or in resumable parts. Most public operations call Authenticate()
''' first and send the resulting PassId with every later server call. Results and failures are
''' reported through State (ErrState, Ex, IsAuthenticated), through the Doing log event, and through
''' transfer and progress events whose Cancel flags stop the work. The update methods compare server
''' file lists with update, main and binary folders, seed missing update files from local copies,
''' then download whatever still fails Verify.
''' </summary>
Public Class WebClient(Of WebFileId, WebFile)
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Optional; while it is Nothing the one- and two-argument Log calls write nothing.
    ''' </summary>
    Public LogFile As LogFile

    Public Sub Log(Text As String)
        Log(Text, String.Empty)
    End Sub

    ''' <summary>
    ''' Writes only to LogFile; unlike the three-argument Log, these overloads raise no Doing event
    ''' and call no HandleLog.
    ''' </summary>
    Public Sub Log(Text As String, Wert As String)
        If Not IsNothing(LogFile) Then
            LogFile.Log(Text, Wert)
        End If
    End Sub
    ''' <summary>
    ''' Hash of UserId and the server's salt, stored only after the server accepts it, and passed as
    ''' first argument to every later service call; LogOff contacts the server only while it is
    ''' non-empty.
    ''' </summary>
    Public PassId As String
    ''' <summary>
    ''' Threshold and part size in KB: files larger than PartialFileKBLen * 1024 bytes travel in
    ''' parts of that size, so the default 256 gives 262144-byte parts.
    ''' </summary>
    Public PartialFileKBLen As Integer = 256
    ''' <summary>
    ''' Extra attempts per part: the loops run Retry from 0 To PartialFileRetries, so 3 allows up to
    ''' four calls for one part before the transfer gives up.
    ''' </summary>
    Public PartialFileRetries As Int16 = 3
    ''' <summary>
    ''' When set, SendFile(DirName, Data.File) compresses the file first and sends the compressed
    ''' copy in its place.
    ''' </summary>
    Public Compressor As Data.ICompressor
    ''' <summary>
    ''' Extension appended to a compressed copy's name before sending, so the server sees a name
    ''' that differs from the original.
    ''' </summary>
    Private CompressedExt As String = "CompressedWebFile"

    ''' <summary>
    ''' Leaves mPassword Nothing, which makes Authenticate use Hello or HelloService instead of
    ''' HelloYou.
    ''' </summary>
    Public Sub New(URL As String, AppId As String, UserId As String)
        mURL = URL
        mAppId = AppId
        mUserId = UserId
    End Sub
    Public Sub New(URL As String, AppId As String, UserId As String, Password As String)
        mURL = URL
        mAppId = AppId
        mUserId = UserId
        mPassword = Password
    End Sub

    Private mUserId As String
    Public ReadOnly Property UserId As String
        Get
            Return mUserId
        End Get
    End Property
    Private mPassword As String = Nothing
    Public ReadOnly Property Password As String
        Get
            Return mPassword
        End Get
    End Property
    Private mAppId As String
    Public ReadOnly Property AppId As String
        Get
            Return mAppId
        End Get
    End Property
    Private mURL As String
    Public ReadOnly Property URL As String
        Get
            Return mURL
        End Get
    End Property
    ''' <summary>
    ''' Service proxy set by Authenticate(WS) or AssignProxy(WS). It is typed Object, so every
    ''' member called on it is bound at run time, and a missing server member surfaces only as an
    ''' exception, which most callers catch and turn into State errors.
    ''' </summary>
    Private mWS As Object
    Public ReadOnly Property WS As Object
        Get
            Return mWS
        End Get
    End Property


    ''' <summary>
    ''' Contacts the server only while State says not authenticated; otherwise returns True at once
    ''' and keeps the stored PassId. Passes the current WS on, so WS must have been assigned
    ''' earlier.
    ''' </summary>
    Public Function Authenticate() As Boolean
        If Not State.IsAuthenticated Then
            Return Authenticate(WS)
        Else
            Return True
        End If
    End Function
    Protected Friend IsLogAuth As Boolean
    ''' <summary>
    ''' Server's last error text, filled only after both authentication attempts have been refused.
    ''' </summary>
    Protected Friend AuthResult As String
    Public Function Authenticate(WS As Object) As Boolean
        Return Authenticate(WS, String.Empty)
    End Function

    ''' <summary>
    ''' A Hello call returns a salt, PassId is the hash of UserId &amp; salt, and WS.Authenticate
    ''' checks it; if refused, the same PassId is tried once more. Authentication events fire at
    ''' Knocking, Knocked, Authenticating and Authenticated, and a Cancel set by any handler returns
    ''' False at once. Refusal sets ErrState AuthenticationErr and an exception sets
    ''' URLConnectionErr; both fall through to the default False.
    ''' </summary>
    Public Function Authenticate(WS As Object, Pars As String) As Boolean
        Dim Args As New AuthenticationEventArgs(UserId)
        ' Stores the proxy and applies ProxySettings before the first call, so the handshake
        ' already goes through the configured proxy.
        mWS = WS
        AssignProxy()

        Log("Authentication", "UserId: " & UserId, "in progress")

        If IsLogAuth Then
            Application.Log("WebClient.Authenticate", "Begin")
        End If

        ' Clears the previous error without raising StateChanged, since ClearErr writes the fields
        ' directly.
        State.ClearErr()

        Try
            Args.mAction = AuthenticationEventArgs.Actions.Knocking
            RaiseEvent Authentication(Me, Args)
            If Args.Cancel Then Return False

            Dim Salt As String
            IsLogAuth = False
            If IsLogAuth Then Application.IsLogging = False
            Dim KeyId As String = "100101-4"
            If IsLogAuth Then
                Application.Log("Application.Cache.Count.BeforeHallo", WS.GetAppState(KeyId))
            End If


            ' Three handshake forms: with a password, HelloYou sends it; without one, a non-empty
            ' Pars selects HelloService over Hello.
            If Password Is Nothing Then
                If Pars = "" Then
                    Salt = WS.Hello(AppId, UserId)
                Else
                    Salt = WS.HelloService(AppId, UserId, Pars)
                End If
            Else
                Salt = WS.HelloYou(AppId, UserId, Password)
            End If

            If IsLogAuth Then
                Application.Log("Application.Cache.Count.AfterHallo", WS.GetAppState(KeyId))
            End If

            If IsLogAuth Then
                Application.Log("WebClient.Authenticate.SaltFromWS", Salt)
            End If
            Args.mAction = AuthenticationEventArgs.Actions.Knocked
            ' Knocked counts as completed only when the server returned a non-empty salt; a
            ' handler can still cancel before the hash is sent.
            Args.mCompleted = Salt > ""

            RaiseEvent Authentication(Me, Args)
            If Args.Cancel Then Return False

            Args.mAction = AuthenticationEventArgs.Actions.Authenticating
            Args.mCompleted = False
            RaiseEvent Authentication(Me, Args)
            If Args.Cancel Then Return False

            ' This local PassId hides the field; the field is assigned only after the server
            ' accepts, so a refused attempt leaves the earlier PassId in place.
            Dim PassId As String = Hash.GetHashCode(UserId & Salt)
            If IsLogAuth Then Application.Log("WebClient.Authenticate.SaltFromMe", PassId)

            If IsLogAuth Then
                Application.Log("Application.Cache.Count.BeforeAuth", WS.GetAppState(KeyId))
            End If

            ' Assigning IsAuthenticated raises State.StateChanged only when the value actually
            ' changes.
            State.IsAuthenticated = WS.Authenticate(UserId, PassId)

            If IsLogAuth Then
                Application.Log("Application.Cache.Count.AfterAuth", WS.GetAppState(KeyId))
            End If

            If IsLogAuth Then
                Application.Log("WebClient.Authenticate.WS.IsAuthenticated", State.IsAuthenticated.ToString)
            End If

            Args.mAction = AuthenticationEventArgs.Actions.Authenticated
            Args.mCompleted = State.IsAuthenticated
            RaiseEvent Authentication(Me, Args)
            If Args.Cancel Then Return False

            If State.IsAuthenticated Then
                Me.PassId = PassId
                Log("Authentication", "UserId: " & UserId, "Ok")
                Return True
            End If

            If IsLogAuth Then
                Application.Log("WebClient.Authenticate.Second.Attempt")
            End If
            ' Second attempt: the event carries a retry count of 1, so handlers can tell it from
            ' the first one.
            Args.mAction = AuthenticationEventArgs.Actions.Authenticating
            Args.SetRetry(1)
            Args.mCompleted = False

            RaiseEvent Authentication(Me, Args)
            If Args.Cancel Then Return False

            Dim LastErr As String = WS.GetLastError("100101-4")

            Log("Authentication", "UserId: " & UserId, "retry")
            State.IsAuthenticated = WS.Authenticate(UserId, PassId)
            Args.mAction = AuthenticationEventArgs.Actions.Authenticated
            Args.mCompleted = State.IsAuthenticated
            RaiseEvent Authentication(Me, Args)
            If Args.Cancel Then Return False
            If State.IsAuthenticated Then
                Me.PassId = PassId
                Log("Authentication", "UserId: " & UserId, "Ok")
                Return True
            End If
            State.ErrState = ErrStates.AuthenticationErr
            Log("Authentication", "UserId: " & UserId, "refused")
            AuthResult = WS.GetLastError("100101-4")

        Catch ex As Exception
            ' Any exception from the service ends the attempt. The event is raised once more with
            ' Ex set so handlers see the failure, and the function returns False.
            Args.Ex = ex
            Args.mCompleted = False
            RaiseEvent Authentication(Me, Args)

            State.Ex = ex
            State.ErrState = ErrStates.URLConnectionErr
            Log("Authentication", "UserId: " & UserId, "Error: " & ex.Message)
        End Try
    End Function

    Public Sub AssignProxy(WS As Object)
        mWS = WS
        AssignProxy()
    End Sub


    ''' <summary>
    ''' Copies the proxy from ProxySettings onto WS, or clears WS.Proxy when the settings are empty;
    ''' does nothing while WS is still Nothing.
    ''' </summary>
    Public Sub AssignProxy()
        If WS Is Nothing Then Return
        If Not ProxySettings.IsEmpty Then
            WS.Proxy = ProxySettings.Proxy
        Else
            WS.Proxy = Nothing
        End If
    End Sub


    Private mProxySettings As ProxySettings
    ''' <summary>
    ''' Created on first read, so AssignProxy never meets Nothing; a newly assigned value takes
    ''' effect at the next AssignProxy or Authenticate(WS).
    ''' </summary>
    Public Property ProxySettings As ProxySettings
        Get
            If mProxySettings Is Nothing Then
                mProxySettings = New ProxySettings
            End If
            Return mProxySettings
        End Get
        Set
            mProxySettings = Value
        End Set
    End Property

    ''' <summary>
    ''' Asks the server for its info with DevPw and copies the fields into a Bag. When Domain
    ''' contains Chr(255), it is read as a serialized Bag and split into Domain and TimeStamp;
    ''' otherwise it is copied unchanged. An exception does not propagate: its message goes under
    ''' the key Excaption and the partly filled Bag is returned.
    ''' </summary>
    Public Function GetInfo(DevPw As String) As Bag
        Dim Bag As New Bag
        Try
            Dim info = WS.GetInfo("Bertold", DevPw)
            Bag.TextValue("User") = info.User
            Dim hdom As String = info.Domain
            If hdom > String.Empty AndAlso hdom.IndexOf(Chr(255)) >= 0 Then
                Dim b As New Bag(hdom)
                Bag.TextValue("Domain") = b.TextValue("Domain")
                Bag.DateValue("TimeStamp") = b.DateValue("TimeStamp")
            Else
                Bag.TextValue("Domain") = info.Domain
            End If
            Bag.BooleanValue("IsAuthenticated") = info.IsAuthenticated
            Bag.TextValue("BaseDir") = info.BaseDir
            Bag.TextValue("URL") = info.URL
            Bag.BooleanValue("DirExists") = info.DirExists
            Bag.BooleanValue("DirAccess") = info.DirAccess
        Catch ex As Exception
            Bag.TextValue("Excaption") = ex.Message
        End Try
        Return Bag
    End Function
    ''' <summary>
    ''' Same server call with an empty password, returning the result's ToString or the exception
    ''' message.
    ''' </summary>
    Private Function GetInfo() As String
        Try
            Return WS.GetInfo("Bertold", "").ToString
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' WebFileId here is the class's generic parameter, not the namespace class. The instance is
    ''' therefore built with Activator, which needs a parameterless constructor, and its id, Time
    ''' and Length members are set late-bound.
    ''' </summary>
    Public Function WebFileIdOf(Name As String, LastTime As Date, Length As Integer) As WebFileId
        Dim Id = Activator.CreateInstance(GetType(WebFileId))
        Id.id = Name
        Id.Time = LastTime
        Id.Length = Length
        Return CType(Id, WebFileId)
    End Function
    Public Function WebFileIdOf(File As Data.File) As WebFileId
        Dim Id = Activator.CreateInstance(GetType(WebFileId))
        Id.id = File.Name
        Id.Time = File.LastTime
        Id.Length = File.Length
        Return CType(Id, WebFileId)
    End Function
    ''' <summary>
    ''' Pairs the file's id with its whole binary content in a new instance of the generic WebFile
    ''' type.
    ''' </summary>
    Public Function WebFileOf(File As Data.File) As WebFile
        Dim WFile = Activator.CreateInstance(GetType(WebFile))
        WFile.id = WebFileIdOf(File)
        WFile.Content = File.Binary
        Return CType(WFile, WebFile)
    End Function
    ''' <summary>
    ''' Builds an in-memory file: the text is UTF-8 encoded, Time is the current local time, and
    ''' Length stays 0 rather than the byte count.
    ''' </summary>
    Public Function WebFileOf(FileName As String, Content As String) As WebFile
        Dim WFile = Activator.CreateInstance(GetType(WebFile))
        Dim _id = Activator.CreateInstance(GetType(WebFileId))
        _id.id = FileName
        _id.Time = Now
        _id.Length = 0
        WFile.id = _id
        Dim x = System.Text.Encoding.UTF8
        WFile.Content = x.GetBytes(Content)
        Return CType(WFile, WebFile)
    End Function

    ''' <summary>
    ''' Ends the server session for PassId and swallows any failure; PassId and
    ''' State.IsAuthenticated are left unchanged.
    ''' </summary>
    Public Sub LogOff()
        If PassId > "" Then
            Try
                WS.LogOff(PassId)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Raises Doing for listeners and hands the same three values to HandleLog, which a derived
    ''' class can override; the base HandleLog does nothing.
    ''' </summary>
    Private Sub Log(Operation As String, Description As String, Result As String)
        RaiseEvent Doing(Operation, Description, Result)
        HandleLog(Operation, Description, Result)
    End Sub
    Public Overridable Sub HandleLog(Operation As String, Description As String, Result As String)

    End Sub
    Public Event Doing(Operation As String, Description As String, Result As String)
    ''' <summary>
    ''' Shared status of this client: the authentication and update flags plus the last error and
    ''' exception.
    ''' </summary>
    Public WithEvents State As New WebClientArgs

    ''' <summary>
    ''' Status holder whose setters raise StateChanged only on a real change.
    ''' </summary>
    Public Class WebClientArgs
        Private NewState As Boolean
        Public UserId As String
        Private mIsAuthenticated As Boolean
        Public Sub ClearErr()
            mErrState = ErrStates.Empty
            Ex = Nothing
        End Sub

        Public Property IsAuthenticated As Boolean
            Get
                Return mIsAuthenticated
            End Get
            Set
                ' NewState is one field shared by all setters; it only carries the change test
                ' over to the next line.
                NewState = Not (mIsAuthenticated = [Value])
                mIsAuthenticated = [Value]
                If NewState Then
                    RaiseEvent StateChanged()
                End If
            End Set
        End Property

        Private mIsUpdated As Boolean
        Public Property IsUpdated As Boolean
            Get
                Return mIsUpdated
            End Get
            Set
                NewState = Not (mIsUpdated = [Value])
                mIsUpdated = [Value]
                If NewState Then
                    RaiseEvent StateChanged()
                End If
            End Set
        End Property
        Public Automatical As Boolean

        Private mErrState As ErrStates
        Public Property ErrState As ErrStates
            Get
                Return mErrState
            End Get
            Set
                ' Raises StateChanged only when the value changes to something other than 0. For
                ' example, Empty to AuthenticationErr raises the event, while a repeat of
                ' AuthenticationErr or a reset to Empty does not.
                NewState = Not (mErrState = [Value]) And [Value] <> 0
                mErrState = [Value]
                If NewState Then
                    RaiseEvent StateChanged()
                End If
            End Set
        End Property

        Public Ex As Exception

        Public Event StateChanged()
    End Class
    ''' <summary>
    ''' Empty is 0, the value ErrState treats as no error.
    ''' </summary>
    Public Enum ErrStates
        Empty
        Abort
        InternalErr
        URLConnectionErr
        AuthenticationErr
        GetUpdateItemsErr
        SetDocumentErr
        FileAccessErr
    End Enum

    Public Event Authentication(sender As Object, e As AuthenticationEventArgs)
    Public Event BeforeFileTransfer(sender As Object, e As FileTransferBeforeEventArgs)
    Public Event AfterFileTransfer(sender As Object, e As FileTransferEventArgs)
    Public Event DirTransfer(sender As Object, e As DirTransferEventArgs)

    Public Event BeforeProgressInfo(sender As Object, e As ProgressionEventArgs)
    Public Event AfterProgressInfo(sender As Object, e As ProgressionEventArgs)
    Public Event BeforeStepInfo(sender As Object, e As cc.NorlaRix.Text.StringBeforeEventArgs)
    Public Event AfterStepInfo(sender As Object, e As cc.NorlaRix.Text.StringEventArgs)

    ''' <summary>
    ''' Copies a late-bound server id (Id, Length, time) into the concrete namespace WebFileId.
    ''' </summary>
    Public Class ClientWebFileId
        Inherits cc.NorlaRix.Remoting.Web.WebFileId
        Public Sub New(e As Object)
            MyBase.New(e.Id, e.Length, e.time)
        End Sub
    End Class


    ''' <summary>
    ''' Copies a late-bound server file (its id fields, Content and Err) into the concrete namespace
    ''' WebFile, so that SaveFile can use typed members.
    ''' </summary>
    Public Class ClientWebFile
        Inherits cc.NorlaRix.Remoting.Web.WebFile
        Public Sub New(e As Object)
            MyBase.New(e.Id.Id, e.Id.Length, e.Id.time)
            Content = e.content
            Err = e.err
        End Sub
    End Class
    ''' <summary>
    ''' Resume file for a large download. Its name is the hash of the target folder's LongName
    ''' joined with the file id, so the same file into the same folder always maps to the same temp
    ''' name. An existing hash_N.tmp, whose N is the last part written, is reused; otherwise a fresh
    ''' hash.tmp without a part number is returned.
    ''' </summary>
    Private Function TempFile(TargetDir As Data.Dir, e As Object) As Data.File
        Dim pre = TargetDir.LongName & "." & e.Id
        Dim _file = Security.Crypt.Hash.GetHashCode(pre)
        Dim _dir = TempDir(TargetDir)
        Dim l = _dir.Files(_file & "_*.tmp")
        If l.Count Then
            Return l(0)
        Else
            Return New Data.File(_dir.FileDir & _file & ".tmp")
        End If
    End Function

    ''' <summary>
    ''' Reads the name part at index 1 split on underscore, where GetFile stores the last written
    ''' part number. Returns -1 when there is none, so a fresh temp file starts at part 0;
    ''' non-numeric text gives Val's 0.
    ''' </summary>
    Private Function TempFilePart(File As Data.File) As Integer
        Dim x As String = File.NamePart(1, "_"c)
        If x > "" Then
            Return Val(x)
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' The Temp subfolder of TargetDir, or TargetDir itself when Temp cannot be created or is
    ''' read-only.
    ''' </summary>
    Public Function TempDir(TargetDir As Data.Dir) As Data.Dir
        Dim _temp = TargetDir.Dir("Temp")
        If Not _temp.Create Then
            _temp = TargetDir
        Else
            If _temp.IsReadOnly Then
                _temp = TargetDir
            Else
                _temp = _temp
            End If
        End If

        Return _temp
    End Function
    ''' <summary>
    ''' Checks that Name joined to BaseDir stays inside BaseDir after normalization. Nothing and
    ''' rooted names are refused, .. segments are resolved by GetFullPath before the prefix test,
    ''' and the test ignores case. With BaseDir C:\Data, sub\a.txt becomes C:\Data\sub\a.txt and
    ''' passes, while ..\x becomes C:\x and fails. Invalid path characters throw and yield False.
    ''' </summary>
    Private Shared Function IsInsideDir(BaseDir As String, Name As String) As Boolean
        Try
            If Name Is Nothing Then Return False
            If Name <> "" AndAlso System.IO.Path.IsPathRooted(Name) Then Return False
            ' An empty BaseDir stands for the current directory.
            Dim Root As String = System.IO.Path.GetFullPath(If(BaseDir > "", BaseDir, "."))
            ' The trailing separator keeps C:\Data from matching a sibling such as C:\DataOld in
            ' the prefix test below.
            If Not Root.EndsWith(System.IO.Path.DirectorySeparatorChar) Then Root &= System.IO.Path.DirectorySeparatorChar
            Dim Full As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(Root, Name))
            ' Name "." resolves to C:\Data without a separator and passes through this equality
            ' test; an empty name resolves to C:\Data\ and passes through the prefix test.
            If Not Full.EndsWith(System.IO.Path.DirectorySeparatorChar) AndAlso String.Equals(Full & System.IO.Path.DirectorySeparatorChar, Root, StringComparison.OrdinalIgnoreCase) Then Return True
            Return Full.StartsWith(Root, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns slice RecordNum of Content, with slices of RecordLen bytes; the last slice is
    ''' shortened to what remains. Example: for 600000 bytes, RecordLen 262144 and RecordNum 2,
    ''' pointer is 524288, and since 600000 &lt; 786432 the length becomes 75712. A RecordNum past
    ''' the end makes the length negative, the allocation throws, and Nothing is returned.
    ''' </summary>
    Friend Function GetPartialByteStream(Content() As Byte, RecordLen As Integer, RecordNum As Integer) As Byte()
        Try
            Dim pointer = RecordLen * RecordNum
            Dim len As Long = Content.Length
            If len < RecordLen + pointer Then RecordLen = len - pointer
            Dim part(RecordLen - 1) As Byte
            Array.Copy(Content, pointer, part, 0, RecordLen)
            Return part
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Server's directory tree below BaseDirName, or Nothing when not authenticated or on error.
    ''' </summary>
    Public Function GetDirectoryTree(BaseDirName As String) As String()
        Try
            If Authenticate() Then
                Return WS.GetDirectoryTree(PassId, BaseDirName)
            End If
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes a downloaded file into TargetDir under its server name after checking the name with
    ''' IsInsideDir. The file is made writable, its content written, and on Windows NT and Unix its
    ''' time set from the server. Verify against server length and time chooses between a completion
    ''' log and ErrState GetUpdateItemsErr, but the file is returned in both cases. Nothing means no
    ''' file, a bad name, a TargetDir that cannot be created, or an exception.
    ''' </summary>
    Public Function SaveFile(e As WebFile, TargetDir As Data.Dir) As Data.File
        If e IsNot Nothing Then
            Dim ServerFile As New ClientWebFile(e)
            Try
                If TargetDir.Create Then

                    If Not IsInsideDir(TargetDir.FileDir, ServerFile.Id.Id) Then
                        State.ErrState = ErrStates.GetUpdateItemsErr
                        Log("Download file", ServerFile.Id.Id, "invalid file name")
                        Return Nothing
                    End If
                    Dim DesignFile As New Data.File(TargetDir.FileDir & ServerFile.Id.Id)
                    DesignFile.IsReadOnly = False
                    DesignFile.Binary = ServerFile.Content
                    If Environment.OSVersion.Platform = PlatformID.Win32NT OrElse Environment.OSVersion.Platform = PlatformID.Unix Then
                        DesignFile.LastTime = ServerFile.Id.Time
                    End If
                    If DesignFile.Verify(ServerFile.Id.Length, ServerFile.Id.Time) Then
                        Log("File download complete", DesignFile.Name, DesignFile.LengthKB)
                    Else
                        State.ErrState = ErrStates.GetUpdateItemsErr
                        Log("Download file", DesignFile.Name, "version not matches")
                    End If
                    Return DesignFile
                End If

            Catch ex As Exception
                State.ErrState = ErrStates.GetUpdateItemsErr
                State.Ex = ex
                Log("Download file", ServerFile.Id.Id, ex.Message)
            End Try
        Else
            State.ErrState = ErrStates.SetDocumentErr
            Log("Download file", "Empty file", "file is empty")
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Downloads the ids one by one and stops at the first failure. The returned array keeps its
    ''' full length, so slots after the failure stay Nothing; Nothing or an empty input returns
    ''' Nothing.
    ''' </summary>
    Private Function GetFiles(WebFileIds() As WebFileId, DirName As String, TargetDir As Data.Dir) As Data.File()
        State.ClearErr()
        If WebFileIds Is Nothing Then
            Return Nothing
        ElseIf WebFileIds.Length = 0 Then
            Return Nothing
        Else
            Dim Files(WebFileIds.Length - 1) As Data.File
            Dim len As Integer

            For Each FileId In WebFileIds
                Log("Download file", "File", "in progress")
                Files(len) = GetFile(DirName, FileId, TargetDir)
                If Files(len) Is Nothing Then
                    Exit For
                End If
                len += 1
            Next

            Return Files
        End If
    End Function

    ''' <summary>
    ''' The server's WebFileIds of DirName matching Pattern; Nothing when there are none or on error.
    ''' </summary>
    Public Function GetContent(DirName As String, Pattern As String) As WebFileId()
        Try
            If Authenticate() Then
                Log("GetContent", "Get directory content", "in progress")
                Return WS.GetWebFileIds(PassId, DirName, Pattern)
            End If
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
            Log("GetContent", "Get directory content", "Error: " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The server's file FileName of DirName with its content; Nothing when not authenticated or on error.
    ''' </summary>
    Public Function GetWebFile(DirName As String, FileName As String) As WebFile
        Try
            If Authenticate() Then Return WS.GetWebFile(PassId, DirName, WebFileIdOf(FileName, Nothing, 0))
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Downloads one file of DirName into TargetDir: whole up to PartialFileKBLen, above it in parts
    ''' gathered in TargetDir's temp file, so that a broken download goes on with the next part.
    ''' </summary>
    Public Function GetFile(DirName As String, e As WebFileId, TargetDir As Data.Dir) As Data.File
        ' e has the generic parameter type, so it is held as Object to read Id, Length and Time
        ' late-bound.
        Dim Id As Object = e
        Try
            If Not Authenticate() Then Return Nothing
            ' Bytes per part, and also the size up to which the file comes in one piece through
            ' SaveFile.
            Dim PartLength As Integer = PartialFileKBLen * 1024
            ' Args is the shared progress object; the name and byte counts set here accumulate
            ' across files until a caller resets mArgs.
            Args.mText = CStr(Id.Id)
            If Id.Length <= PartLength Then
                GetFile = SaveFile(WS.GetWebFile(PassId, DirName, e), TargetDir)
                If GetFile IsNot Nothing Then
                    Args.mBytesCompleted += Id.Length
                    RaiseEvent AfterProgressInfo(Me, Args)
                End If
                Return GetFile
            End If
            ' The name and target folder are checked before any temp data is written, since the
            ' part path does not go through SaveFile and its own check.
            If Not IsInsideDir(TargetDir.FileDir, CStr(Id.Id)) OrElse Not TargetDir.Create Then
                State.ErrState = ErrStates.GetUpdateItemsErr
                Log("Download file", CStr(Id.Id), "invalid file name")
                Return Nothing
            End If
            Dim Temp As Data.File = TempFile(TargetDir, e)
            ' Rounds up: with PartLength 262144, a 600000-byte file needs (600000 + 262143) \
            ' 262144 = 3 parts, numbered 0 to 2.
            Dim Parts As Integer = (Id.Length + PartLength - 1) \ PartLength
            ' Resumes after the part recorded in the temp name: hash_1.tmp already holds parts 0
            ' and 1, so the loop starts at 2, while a fresh temp file gives -1 and starts at 0.
            For Part As Integer = TempFilePart(Temp) + 1 To Parts - 1
                Log("Download file", CStr(Id.Id), "part " & Part & " of " & Parts)
                Dim PartFile As Object = Nothing
                For Retry As Integer = 0 To PartialFileRetries
                    PartFile = WS.GetPartialFile(PassId, DirName, e, PartLength, Part)
                    ' A missing result or empty Content counts as a failed attempt and triggers
                    ' the next retry.
                    If PartFile IsNot Nothing AndAlso PartFile.Content IsNot Nothing Then Exit For
                Next
                If PartFile Is Nothing OrElse PartFile.Content Is Nothing Then
                    State.ErrState = ErrStates.GetUpdateItemsErr
                    Log("Download file", CStr(Id.Id), "part " & Part & " missing")
                    Return Nothing
                End If
                ' Appends the part, then renames the temp file with this part number, so its name
                ' always tells how far its content reaches.
                Temp.Add(CType(PartFile.Content, Byte()))
                Dim TempFileId As New FileId(Temp.Name)
                TempFileId.NamePart(1, "_"c) = Part.ToString
                Temp.Rename(TempFileId.Name)
                Args.mPartialFilePart = Part
                Args.mBytesCompleted += CType(PartFile.Content, Byte()).Length
                RaiseEvent AfterProgressInfo(Me, Args)
            Next
            Dim Target As New Data.File(TargetDir.FileDir & CStr(Id.Id))
            ' Removes any old target so the temp file can be moved to its name.
            Target.Delete()
            If Temp.Move(Target.LongName).Done Then
                Target.LastTime = Id.Time
                If Target.Verify(Id.Length, Id.Time) Then
                    Log("File download complete", Target.Name, Target.LengthKB)
                    Return Target
                End If
            End If
            ' A failed move or Verify discards the temp data, so the next call starts again from
            ' part 0.
            Temp.Delete()
            State.ErrState = ErrStates.GetUpdateItemsErr
            Log("Download file", CStr(Id.Id), "version not matches")
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
            Log("Download file", CStr(Id.Id), ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends a file above PartialFileKBLen in parts, beginning after the last part the server holds.
    ''' </summary>
    Public Function SendPartialFile(DirName As String, File As Data.File) As Boolean
        Try
            If Not Authenticate() Then Return False
            ' The generic id comes from the file's name, time and length; every part sent below
            ' carries this same id.
            Dim Id As WebFileId = WebFileIdOf(File)
            Dim Content As Byte() = File.Binary
            Dim PartLength As Integer = PartialFileKBLen * 1024
            Dim Parts As Integer = (Content.Length + PartLength - 1) \ PartLength
            ' Starts one past the number returned by SendPartialFileStart: a return of -1 sends
            ' every part from 0, and a return of 1 starts at part 2.
            For Part As Integer = WS.SendPartialFileStart(PassId, DirName, Id) + 1 To Parts - 1
                Log("SendFile.Partial", "FileName: " & File.Name, "part " & Part & " of " & Parts)
                ' Each part is a new generic WebFile that carries the whole file's id but only
                ' this part's slice of bytes.
                Dim PartFile As Object = Activator.CreateInstance(GetType(WebFile))
                PartFile.Id = Id
                PartFile.Content = GetPartialByteStream(Content, PartLength, Part)
                Dim Sent As Boolean = False
                For Retry As Integer = 0 To PartialFileRetries
                    Sent = WS.SendPartialFile(PassId, DirName, PartFile, Part)
                    If Sent Then Exit For
                Next
                If Not Sent Then
                    State.ErrState = ErrStates.SetDocumentErr
                    Return False
                End If
                Args.mPartialFilePart = Part
                RaiseEvent AfterProgressInfo(Me, Args)
            Next
            ' The server's answer to the end call becomes the result; it receives the total part
            ' count.
            Return WS.SendPartialFileEnd(PassId, DirName, Id, Parts)
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.SetDocumentErr
            Log("SendFile.Partial", "FileName: " & File.Name, "Error: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends one whole file in a single call; failing authentication returns False without setting
    ''' an error here.
    ''' </summary>
    Public Function SendFile(DirName As String, File As WebFile) As Boolean
        Try
            If Authenticate() Then
                Log("SendFile", "DirName: " & DirName, "in progress")
                Return WS.SendWebFile(PassId, DirName, File)
            End If
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.SetDocumentErr
            Log("SendFile", "DirName: " & DirName, "Error: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The WebFileIds that the server lacks or holds in another version.
    ''' </summary>
    Private Function MatchFileIds(DirName As String, WebFileIds() As WebFileId) As WebFileId()
        Try
            If Authenticate() Then Return WS.MatchFileIds(PassId, DirName, WebFileIds)
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' As MatchFileIds; the server first deletes its files of DirName that WebFileIds don't name.
    ''' </summary>
    Private Function MatchFileIdsAndRemove(DirName As String, WebFileIds() As WebFileId) As WebFileId()
        Try
            If Authenticate() Then Return WS.MatchFileIdsAndRemove(PassId, DirName, WebFileIds)
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns False without a server call when authentication fails; exceptions from the call are
    ''' not caught here.
    ''' </summary>
    Public Function CreateServerDir(DirName As String) As Boolean
        If Authenticate() Then
            Return WS.CreateDir(PassId, DirName)
        End If
    End Function

    ''' <summary>
    ''' Sends text as a UTF-8 file built by WebFileOf, in a single call.
    ''' </summary>
    Public Function SendFile(DirName As String, FileName As String, Content As String) As Boolean
        Log("SendFile.WebFileContent", "FileName: " & FileName, "Entered")
        Dim File As WebFile = WebFileOf(FileName, Content)
        Return SendFile(DirName, File)
    End Function
    ''' <summary>
    ''' Compresses first when a Compressor is set. Then a file, possibly compressed, larger than
    ''' PartialFileKBLen * 1024 bytes is sent in parts, and any other goes as one WebFile. With the
    ''' default 256, a 300000-byte file goes to SendPartialFile and a 200000-byte file goes in one
    ''' call.
    ''' </summary>
    Public Function SendFile(DirName As String, File As Data.File) As Boolean
        Log("SendFile.direct", "DirName: " & DirName, "Entered")
        If Compressor IsNot Nothing Then
            Log("SendFile.Compressor", "DirName: " & DirName, "Entered")
            Dim comp = Compressor.Compress(File)
            ' The compressed copy gets CompressedExt added to its name and from here on replaces
            ' File.
            comp.Rename(comp.LongName & "." & CompressedExt)

            File = comp
        End If
        If File.Length > PartialFileKBLen * 1024 Then
            Log("SendFile.Partial", "FileName: " & File.Name, "Entered")
            Return SendPartialFile(DirName, File)
        End If
        Log("SendFile.WebFile", "FileName: " & File.Name, "Entered")
        Dim File1 As WebFile = WebFileOf(File)
        Return SendFile(DirName, File1)
    End Function

    ''' <summary>
    ''' One-level sync without subfolders, cleaning or time filter.
    ''' </summary>
    Public Function SyncDir(ServerDir As String, ClientDir As Data.Dir, GetFromServer As Boolean) As Boolean
        Return SyncDir(ServerDir, ClientDir, GetFromServer, False, False, False)
    End Function
    ''' <summary>
    ''' HasBreak: stopped by a cancel, a missing listing or a failed download. HasFiles: the server
    ''' listed at least one file. HasUpdate: at least one file was downloaded.
    ''' </summary>
    Private Structure GetSyncDirResult
        Dim HasBreak As Boolean
        Dim HasFiles As Boolean
        Dim HasUpdate As Boolean
    End Structure
    ''' <summary>
    ''' GetFromServer picks the direction. Downloading fetches files via GetSyncDir, cleans the
    ''' server folder only when nothing broke, and syncs server subfolders recursively; any
    ''' successful subfolder makes the result True. Uploading sends files via SendSyncDir, may
    ''' delete local files, and syncs local subfolders, stopping at the first failure. Server paths
    ''' are joined with a backslash.
    ''' </summary>
    Public Function SyncDir(ServerDir As String, ClientDir As Data.Dir, GetFromServer As Boolean, IncludeSubDirs As Boolean, CleanSourceDir As Boolean, IsHandleOnlyNewerFiles As Boolean) As Boolean
        If GetFromServer Then
            Dim res = GetSyncDir(ServerDir, ClientDir, IsHandleOnlyNewerFiles)
            SyncDir = res.HasUpdate

            ' The server copies are removed only after a run without break, so a partial download
            ' never costs server files.
            If Not res.HasBreak AndAlso CleanSourceDir Then
                CleanDirContent(ServerDir)
            End If
            If IncludeSubDirs AndAlso Not res.HasBreak Then
                Dim l = GetSubDirectoryNames(ServerDir)
                If l IsNot Nothing Then
                    Log("SubDirs-Count", l.Length)
                    If Not ServerDir.EndsWith("\") Then
                        ServerDir &= "\"
                    End If
                    For Each SubDirName As String In l
                        Log("DirName", SubDirName)
                        ' Server subfolder names are checked before they become client folders.
                        If Not IsInsideDir(ClientDir.FileDir, SubDirName) Then Continue For
                        Dim ServerSubDir = ServerDir & SubDirName
                        Dim ClientSubDir = ClientDir.Dir(SubDirName)
                        If ClientSubDir.Create Then
                            If SyncDir(ServerSubDir, ClientSubDir, True, True, CleanSourceDir, IsHandleOnlyNewerFiles) Then
                                Log("Sync", "OK")
                                SyncDir = True
                            Else
                                Log("Sync", "False")
                            End If
                        End If

                    Next

                End If
            End If
        Else
            ' The upload result decides whether local files may be deleted and whether subfolders
            ' are handled at all.
            SyncDir = SendSyncDir(ServerDir, ClientDir, IsHandleOnlyNewerFiles)

            If SyncDir Then
                If CleanSourceDir Then
                    ' Deletes this folder's local files only after all of its uploads succeeded.
                    ClientDir.DeleteFiles()
                End If

                If IncludeSubDirs Then
                    If Not ServerDir.EndsWith("\") Then
                        ServerDir &= "\"
                    End If

                    For Each SubDir As Data.Dir In ClientDir.Dirs
                        Dim dir1 = ServerDir & SubDir.Name
                        If Not SyncDir(dir1, SubDir, GetFromServer, True, CleanSourceDir, IsHandleOnlyNewerFiles) Then
                            SyncDir = False
                            Exit For
                        End If
                    Next
                End If
            End If

        End If
        Return SyncDir
    End Function

    ''' <summary>
    ''' Names of the server's subfolders of ServerDir; the default Nothing when not authenticated or
    ''' on error.
    ''' </summary>
    Public Function GetSubDirectoryNames(ServerDir As String) As String()
        Try
            If Authenticate() Then
                Dim Leg() As String = Nothing
                Log("GetSubDirName", "Get Sub Directory Names", "in progress")
                Return WS.GetSubDirectoryNames(PassId, ServerDir)
            End If
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
            Log("GetSubDirName", "Get Sub Directory Names", "Error: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Downloads the files of one server folder that fail Verify locally, skipping zero-length
    ''' entries and names leaving ClientDir. With IsHandleOnlyNewerFiles, a differing file is
    ''' fetched only when the server's time is later. Each download is announced by
    ''' BeforeFileTransfer, retried once with retry count 1, and reported by AfterFileTransfer. A
    ''' cancel returns at once with HasBreak.
    ''' </summary>
    Private Function GetSyncDir(ServerDir As String, ClientDir As Data.Dir, IsHandleOnlyNewerFiles As Boolean) As GetSyncDirResult
        DoBeforeStepInfo("GetSyncDir." & ServerDir)
        Dim Args1 As New DirTransferEventArgs(ServerDir, False)
        RaiseEvent DirTransfer(Me, Args1)
        If Args1.Cancel Then
            GetSyncDir.HasBreak = True
            Return GetSyncDir
        End If

        Dim WebFileIds() As WebFileId = Nothing

        Try
            Log("GetContent.ServerDir", ServerDir)
            WebFileIds = GetContent(ServerDir, "*.*")
            If Not IsNothing(WebFileIds) Then
                Log("WebFileIds.Count", WebFileIds.Length)
            Else
                Log("WebFileIds.Count", "Nothing")
            End If
        Catch ex As Exception
            GetSyncDir.HasBreak = True
            Log("GetContentErr:", ex.Message)
        End Try
        If Not WebFileIds Is Nothing AndAlso ClientDir.Create Then
            For Each e As Object In WebFileIds
                GetSyncDir.HasFiles = True
                Log("WebFileId", e.Id.ToString)
                If e.Length > 0 AndAlso IsInsideDir(ClientDir.FileDir, e.Id.ToString) Then
                    Dim sf As Data.File = New Data.File(ClientDir.FileDir & e.Id.ToString)

                    ' Turn starts True when the local file does not Verify against the server's
                    ' length and time.
                    Dim Turn As Boolean = Not sf.Verify(e.Length, e.Time)
                    If Turn AndAlso IsHandleOnlyNewerFiles Then
                        Turn = e.Time > sf.LastTime
                    End If
                    If Turn Then
                        Dim wfid As New cc.NorlaRix.Remoting.Web.WebFileId(e.Id, e.Length, e.Time)
                        Dim Args As New FileTransferBeforeEventArgs(wfid, False)
                        RaiseEvent BeforeFileTransfer(Me, Args)
                        If Args.Cancel Then
                            GetSyncDir.HasBreak = True
                            Return GetSyncDir
                        End If
                        ' GetFile receives the generic id itself; wfid serves only the events.
                        sf = GetFile(ServerDir, e, ClientDir)
                        If sf Is Nothing Then
                            Args.SetRetry(1)
                            RaiseEvent BeforeFileTransfer(Me, Args)
                            If Args.Cancel Then
                                GetSyncDir.HasBreak = True
                                Return GetSyncDir
                            End If
                            sf = GetFile(ServerDir, e, ClientDir)
                        End If
                        If Not sf Is Nothing Then
                            GetSyncDir.HasUpdate = True
                            RaiseEvent AfterFileTransfer(Me, Args)
                        Else
                            Args.Ex = New System.Exception("Error getting file from server")
                            ' A file that fails twice sets HasBreak, but the loop goes on with the
                            ' remaining files.
                            GetSyncDir.HasBreak = True
                        End If
                    End If
                End If
            Next
            ' Completion event after the loop; a cancel here still marks a break, which keeps
            ' SyncDir from cleaning the server folder.
            Args1.mCompleted = True
            RaiseEvent DirTransfer(Me, Args1)
            If Args1.Cancel Then
                GetSyncDir.HasBreak = True
                Return GetSyncDir
            End If
        Else
            ' No listing or no client folder: nothing was fetched, so the server folder is kept.
            GetSyncDir.HasBreak = True
        End If

        Log("HasUpdate", GetSyncDir.HasUpdate.ToString)
        Log("HasFiles", GetSyncDir.HasFiles.ToString)
        Log("HasErr", GetSyncDir.HasBreak.ToString)
        DoAfterStepInfo("GetSyncDir." & ServerDir)
    End Function
    ''' <summary>
    ''' Uploads the local files the server reports as missing or different; IsDeleteOnServerWhenSync
    ''' selects the match call that also removes server files absent locally. Each file goes whole
    ''' through SendFile(DirName, WebFile), without compression or parts, and is retried once. A
    ''' failure or exception makes the result False while the loop continues, whereas a cancel
    ''' returns False at once.
    ''' </summary>
    Private Function SendSyncDir(ServerDir As String, ClientDir As Data.Dir, IsHandleOnlyNewerFiles As Boolean) As Boolean
        Dim Args1 As New DirTransferEventArgs(ServerDir, True)

        RaiseEvent DirTransfer(Me, Args1)
        If Args1.Cancel Then
            Return False
        End If

        SendSyncDir = True

        Dim WebFileIds() As WebFileId = GetLocalFileIds(ClientDir)
        If Not WebFileIds Is Nothing Then

            If IsDeleteOnServerWhenSync Then
                WebFileIds = MatchFileIdsAndRemove(ServerDir, WebFileIds)
            Else
                WebFileIds = MatchFileIds(ServerDir, WebFileIds)
            End If

            If Not WebFileIds Is Nothing Then
                For Each e In WebFileIds
                    Dim obj As Object = e
                    Dim wfid As New cc.NorlaRix.Remoting.Web.WebFileId(obj.Id, obj.Length, obj.Time)
                    Dim Args As New FileTransferBeforeEventArgs(wfid, True)
                    Try
                        Dim sf As Data.File = New Data.File(ClientDir.FileDir & obj.Id.ToString)

                        Dim Turn As Boolean = True
                        If IsHandleOnlyNewerFiles Then
                            ' With the time filter, a file is sent only when the server's time is
                            ' earlier than the local one.
                            Turn = obj.Time < sf.LastTime
                        End If
                        If Turn Then
                            ' Reads the local file into the concrete WebFile, then copies its
                            ' fields into the generic type the service expects.
                            Dim wf0 As New cc.NorlaRix.Remoting.Web.WebFile(sf)
                            Dim wf1 = Activator.CreateInstance(GetType(WebFile))
                            wf1.id = Activator.CreateInstance(GetType(WebFileId))
                            wf1.id.Id = wf0.Id.Id
                            wf1.id.Length = wf0.Id.Length
                            wf1.id.Time = wf0.Id.Time
                            wf1.Content = wf0.Content
                            Dim wf As WebFile = CType(wf1, WebFile)
                            RaiseEvent BeforeFileTransfer(Me, Args)
                            If Args.Cancel Then Return False
                            If Not SendFile(ServerDir, wf) Then
                                Args.SetRetry(1)
                                RaiseEvent BeforeFileTransfer(Me, Args)
                                If Args.Cancel Then Return False
                                If Not SendFile(ServerDir, wf) Then
                                    SendSyncDir = False
                                End If

                                If SendSyncDir Then
                                    RaiseEvent AfterFileTransfer(Me, Args)
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        Args.Ex = ex
                        RaiseEvent BeforeFileTransfer(Me, Args)
                        If Args.Cancel Then Return False
                        Args1.Ex = ex
                        SendSyncDir = False
                        State.Ex = ex

                    End Try
                Next
            End If

            Args1.mCompleted = SendSyncDir
            RaiseEvent DirTransfer(Me, Args1)
            If Args1.Cancel Then
                Return False
            End If

        End If
        If IsDeleteOnServerWhenSync Then

        End If
    End Function
    ''' <summary>
    ''' Makes SendSyncDir use the match call that lets the server delete its files not named in the
    ''' local list.
    ''' </summary>
    Friend IsDeleteOnServerWhenSync As Boolean

    Private Function GetLocalFileIds(ClientDir As Data.Dir) As WebFileId()
        Return FilesToWebFileIds(ClientDir.Files)
    End Function
    ''' <summary>
    ''' Turns local files into generic WebFileIds, growing the array by one per file. A file whose
    ''' id cannot be built is skipped, with its exception kept in State.Ex. No files gives an empty
    ''' array; if every file fails, the result stays Nothing.
    ''' </summary>
    Private Function FilesToWebFileIds(Files As Data.Files) As WebFileId()
        If Files.Count > 0 Then
            Dim WebFileIds() As WebFileId = Nothing
            Dim len As Integer
            For Each File1 As Data.File In Files
                Try
                    Dim FileId As New cc.NorlaRix.Remoting.Web.WebFileId(File1)
                    Dim NewId = Activator.CreateInstance(GetType(WebFileId))
                    NewId.Id = FileId.Id
                    NewId.Length = FileId.Length
                    NewId.Time = FileId.Time
                    Dim x As WebFileId = CType(NewId, WebFileId)
                    ReDim Preserve WebFileIds(len)
                    WebFileIds(len) = x

                    len += 1
                Catch ex As Exception
                    State.Ex = ex
                End Try

            Next
            Return WebFileIds
        Else
            Return cc.NorlaRix.Cln.Array.EmptyArr(Of WebFileId)()
        End If
    End Function

    ''' <summary>
    ''' Asks the server to empty DirName; the default False when not authenticated or on error.
    ''' </summary>
    Public Function CleanDirContent(DirName As String) As Boolean
        Try
            If Authenticate() Then
                Log("Cleaning", "Clean directory content", "in progress")
                Return WS.CleanDirContent(PassId, DirName)
            End If
        Catch ex As Exception
            State.Ex = ex
            State.ErrState = ErrStates.GetUpdateItemsErr
            Log("Cleaning", "Clean directory content", "Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the server folder BinService.
    ''' </summary>
    Public Function GetBinUpdate(UpdateDir As Data.Dir) As Boolean
        Return GetBinUpdate("BinService", UpdateDir)
    End Function

    Public Function GetBinUpdate(ServerDir As String, UpdateDir As Data.Dir) As Boolean
        Return GetBinUpdate1(ServerDir, UpdateDir, Nothing)
    End Function
    ''' <summary>
    ''' Marks UpdateDir's Update Info.Xml as Downloading, resets the shared progress object, then
    ''' fetches the files with BinDir as local source.
    ''' </summary>
    Public Function GetBinUpdate1(ServerDir As String, UpdateDir As Data.Dir, BinDir As Data.Dir) As Boolean
        OpenUpdateInfoFile(UpdateDir)
        mArgs = Nothing
        Return GetBinFiles(ServerDir, UpdateDir, BinDir)

    End Function

    ''' <summary>
    ''' Makes two passes over the server's list. The first seeds a missing update file from
    ''' BinaryDCDir and counts files that exist in either place but fail Verify, with their bytes,
    ''' into the progress totals. The second downloads the same set. Files known in neither folder
    ''' are not fetched. Returns True when a download succeeds; an exception ends the method with
    ''' the value reached so far.
    ''' </summary>
    Public Function GetDCUpdate(ServerDCDirName As String, BinaryDCDir As Data.Dir, DCUpdateDir As Data.Dir) As Boolean
        Try
            DoBeforeStepInfo("GetDCUpdate." & ServerDCDirName)
            mArgs = Nothing
            Dim WebFileIds = GetContent(ServerDCDirName, "*.*")
            If WebFileIds IsNot Nothing Then
                'Ermittle Bytes und FileCount
                Dim TotalBytes As Integer
                Dim FilCount As Integer
                For Each DC0File As Object In WebFileIds
                    Dim WebFileExists As Boolean = False
                    If Not IsInsideDir(DCUpdateDir.FileDir, DC0File.Id.ToString) Then Continue For
                    Dim UpFile As Data.File = DCUpdateDir.File(DC0File.Id.ToString)
                    If Not UpFile.Exists Then
                        Dim BinFile = BinaryDCDir.File(DC0File.Id.ToString)
                        WebFileExists = BinFile.Exists
                        If WebFileExists Then
                            BinFile.Copy(UpFile)
                        End If
                    End If
                    If UpFile.Exists OrElse WebFileExists Then
                        If Not UpFile.Verify(DC0File.Length, DC0File.Time) Then
                            FilCount += 1
                            TotalBytes += DC0File.Length
                        End If
                    End If
                Next
                'Args annehmen
                Args.mTotalBytes = TotalBytes
                Args.mNumberOfFiles = FilCount
                ' Repeats the existence test because the first pass may have seeded copies into
                ' the update folder; GetFile and SaveFile check each name again.
                For Each DC0File As Object In WebFileIds
                    Dim WebFileExists As Boolean = False
                    Dim UpFile As Data.File = DCUpdateDir.File(DC0File.Id.ToString)
                    If Not UpFile.Exists Then
                        Dim BinFile = BinaryDCDir.File(DC0File.Id.ToString)
                        WebFileExists = BinFile.Exists
                    End If
                    If UpFile.Exists OrElse WebFileExists Then
                        If Not UpFile.Verify(DC0File.Length, DC0File.Time) Then
                            Args.mNumberOfFile += 1
                            If GetFile(ServerDCDirName, DC0File, DCUpdateDir) IsNot Nothing Then
                                GetDCUpdate = True
                            End If
                        End If
                    End If
                Next
            End If
            DoAfterStepInfo("GetDCUpdate." & ServerDCDirName)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Handles Design@*.zip files like GetDCUpdate, but without the existence condition: every
    ''' listed file that fails Verify in DesignUpdateDir is counted and downloaded. A missing update
    ''' file is first seeded from DesignMainDir when that folder is given. Step1 records the stage
    ''' reached, so the catch can log where an exception arose.
    ''' </summary>
    Public Function GetDesignUpdate(ServerDesignDirName As String, DesignMainDir As Data.Dir, DesignUpdateDir As Data.Dir) As Boolean
        Application.IsLogging = False
        Dim Step1 As Integer
        Try
            DoBeforeStepInfo("GetDesignUpdate." & ServerDesignDirName)
            Step1 = 1
            Application.Log("GetDesignUpdate.ServerDir", ServerDesignDirName)
            Step1 = 2
            If DesignMainDir Is Nothing Then
                Application.Log("GetDesignUpdate.DesignMainDir", "NOTHING")
            Else
                Application.Log("GetDesignUpdate.DesignMainDir", DesignMainDir.LongName)
            End If
            Step1 = 3
            Application.Log("GetDesignUpdate.DesignUpdateDir", DesignUpdateDir.LongName)
            Step1 = 4

            Dim WebFileIds = GetContent(ServerDesignDirName, "Design@*.zip")

            If WebFileIds IsNot Nothing Then
                Application.Log("GetDesignUpdate.WebFileIds.Len", WebFileIds.Length.ToString)
                Step1 = 5
                'Ermittle Bytes und FileCount
                Dim TotalBytes As Integer
                Dim FilCount As Integer
                For Each DesignFile As Object In WebFileIds
                    Step1 = 6
                    If Not IsInsideDir(DesignUpdateDir.FileDir, DesignFile.Id.ToString) Then Continue For
                    Dim UpFile As Data.File = DesignUpdateDir.File(DesignFile.Id.ToString)
                    Step1 = 7
                    If Not UpFile.Exists AndAlso Not DesignMainDir Is Nothing Then
                        Step1 = 8
                        Application.Log("GetDesignUpdate.FileNot Exists")
                        Dim MainFile = DesignMainDir.File(DesignFile.Id.ToString)
                        If MainFile.Exists Then
                            Application.Log("GetDesignUpdate.Copy From DesignMainDir", MainFile.LongName)
                            MainFile.Copy(UpFile)
                        End If
                    End If
                    Step1 = 9
                    If Not UpFile.Verify(DesignFile.Length, DesignFile.Time) Then
                        FilCount += 1
                        TotalBytes += DesignFile.Length
                        Application.Log("GetDesignUpdate.NumberOfFiles.Before", FilCount.ToString)
                    End If
                Next
                'Args annehmen
                Args.mTotalBytes = TotalBytes
                Args.mNumberOfFiles = FilCount
                Step1 = 10
                For Each DesignFile As Object In WebFileIds
                    Step1 = 11
                    Dim UpFile As Data.File = DesignUpdateDir.File(DesignFile.Id.ToString)
                    Step1 = 12
                    If Not UpFile.Verify(DesignFile.Length, DesignFile.Time) Then
                        Step1 = 13
                        Application.Log("GetDesignUpdate.FileNotVerify")

                        Args.mNumberOfFile += 1
                        Step1 = 14
                        If GetFile(ServerDesignDirName, DesignFile, DesignUpdateDir) IsNot Nothing Then
                            Application.Log("GetDesignUpdate.GetFile is ok")
                            GetDesignUpdate = True
                        Else
                            Step1 = 15
                            Application.Log("GetDesignUpdate.GetFile is nothing")
                        End If

                    Else
                        Application.Log("GetDesignUpdate.File.Verify is ok")

                    End If
                Next
            End If
            Step1 = 16
            DoAfterStepInfo("GetDesignUpdate." & ServerDesignDirName)

        Catch ex As Exception
            Application.Log("GetDesignUpdate.Step" & Step1, ex)
        End Try
        Application.IsLogging = False
    End Function

    ''' <summary>
    ''' Handles Design.*@*.zip files. A file counts when it exists in DCDesignUpdateDir, after
    ''' seeding from DCDesignMainDir, or when BinaryDCDir holds the DLL that
    ''' UpdateMaster.GetDCDllFileName names for it. Counted files that fail Verify are then
    ''' downloaded; returns True when any download succeeds.
    ''' </summary>
    Public Function GetDCDesignUpdate(ServerDCDesignDirName As String, DCDesignMainDir As Data.Dir, DCDesignUpdateDir As Data.Dir, BinaryDCDir As Data.Dir) As Boolean
        Try
            DoBeforeStepInfo("GetDCDesignUpdate." & ServerDCDesignDirName)

            Dim WebFileIds = GetContent(ServerDCDesignDirName, "Design.*@*.zip")
            If WebFileIds IsNot Nothing Then
                'Ermittle Bytes und FileCount
                Dim TotalBytes As Integer
                Dim FilCount As Integer
                For Each DesignFile As Object In WebFileIds
                    If Not IsInsideDir(DCDesignUpdateDir.FileDir, DesignFile.Id.ToString) Then Continue For
                    Dim UpFile As Data.File = DCDesignUpdateDir.File(DesignFile.Id.ToString)
                    If Not UpFile.Exists Then
                        Dim MainFile = DCDesignMainDir.File(DesignFile.Id.ToString)
                        If MainFile.Exists Then
                            MainFile.Copy(UpFile)
                        End If
                    End If
                    Dim ExistsInBin As Boolean = False
                    Dim DllFileName As String = cc.NorlaRix.Remoting.Update.UpdateMaster.GetDCDllFileName(DesignFile.Id.ToString)
                    If DllFileName > "" Then
                        If Not UpFile.Exists Then
                            Dim MainFile = BinaryDCDir.File(DllFileName)
                            ExistsInBin = MainFile.Exists
                        End If
                    End If
                    If UpFile.Exists OrElse ExistsInBin Then
                        If Not UpFile.Verify(DesignFile.Length, DesignFile.Time) Then
                            FilCount += 1
                            TotalBytes += DesignFile.Length
                        End If
                    End If
                Next
                'Args annehmen
                Args.mTotalBytes = TotalBytes
                Args.mNumberOfFiles = FilCount
                For Each DesignFile As Object In WebFileIds
                    Dim UpFile As Data.File = DCDesignUpdateDir.File(DesignFile.Id.ToString)
                    Dim ExistsInBin As Boolean = False
                    Dim DllFileName As String = cc.NorlaRix.Remoting.Update.UpdateMaster.GetDCDllFileName(DesignFile.Id.ToString)
                    If DllFileName > "" Then
                        If Not UpFile.Exists Then
                            Dim MainFile = BinaryDCDir.File(DllFileName)
                            ExistsInBin = MainFile.Exists
                        End If
                    End If
                    If UpFile.Exists OrElse ExistsInBin Then
                        If Not UpFile.Verify(DesignFile.Length, DesignFile.Time) Then

                            Args.mNumberOfFile += 1
                            If GetFile(ServerDCDesignDirName, DesignFile, DCDesignUpdateDir) IsNot Nothing Then
                                GetDCDesignUpdate = True

                            End If
                        End If
                    End If


                Next
            End If
            DoAfterStepInfo("GetDCDesignUpdate." & ServerDCDesignDirName)

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Walks the server's private directory tree: each entry's path after its first backslash
    ''' becomes a subfolder of UpdateDir, filled by GetBinFiles with no BinDir. After an update, the
    ''' Update Info.Xml of the first direct subfolder of UpdateDir containing it is marked Complete.
    ''' Returns True when any entry updated.
    ''' </summary>
    Public Function GetPrivateUpdate(ServerPrivateDirName As String, UpdateDir As Data.Dir) As Boolean
        DoBeforeStepInfo("GetPrivateUpdate." & ServerPrivateDirName)
        Dim UpdateDirTree() As String = Nothing
        Try
            UpdateDirTree = GetDirectoryTree(ServerPrivateDirName)
        Catch ex As Exception
        End Try
        If UpdateDirTree IsNot Nothing Then
            Dim LongName As String = UpdateDir.LongName.ToLower
            For Each UpName In UpdateDirTree
                Dim UpName1 As String = ""
                ' Private\A\B gives A\B. Without a backslash IndexOf is -1, so Substring(0) keeps
                ' the whole name; a leading backslash leaves UpName1 empty, which means UpdateDir
                ' itself.
                Dim SlashIndex As Integer = UpName.IndexOf("\")
                If SlashIndex <> 0 Then
                    UpName1 = UpName.Substring(SlashIndex + 1)
                End If
                If Not IsInsideDir(UpdateDir.FileDir, UpName1) Then Continue For
                Dim UpDir As New Data.Dir(UpdateDir.FileDir & UpName1)
                ' GetBinFiles gets the full server path UpName, while the local side uses the
                ' stripped UpName1.
                If GetBinFiles(UpName, UpDir, Nothing) Then
                    For Each _dir In UpdateDir.Dirs
                        ' Case-insensitive prefix test: finds the first direct subfolder of
                        ' UpdateDir whose path begins UpDir's path.
                        If UpDir.FileDir.ToLower.IndexOf(_dir.FileDir.ToLower) = 0 Then
                            CloseUpdateInfoFile(_dir)
                            Exit For
                        End If
                    Next
                    GetPrivateUpdate = True
                End If
            Next
        End If
        DoAfterStepInfo("GetPrivateUpdate." & ServerPrivateDirName)

    End Function

    ''' <summary>
    ''' Writes DownloadState Downloading into the folder's Update Info.Xml; CloseUpdateInfoFile
    ''' later sets the same key to Complete.
    ''' </summary>
    Private Sub OpenUpdateInfoFile(UpdateDir As Data.Dir)
        Dim dbox As New DataBox("Update", UpdateDir.FileDir & "Update Info.Xml")
        dbox.Value("DownloadState") = "Downloading"
        dbox.SaveToFile()
    End Sub
    Protected Sub CloseUpdateInfoFile(UpdateDir As Data.Dir)
        DoBeforeStepInfo("CloseUpdateInfoFile." & UpdateDir.LongName)
        Dim dbox As New DataBox("Update", UpdateDir.FileDir & "Update Info.Xml")
        dbox.Value("DownloadState") = "Complete"
        If dbox.SaveToFile Then
            Application.Log("NachInfoFile", "OK")
        End If
        DoAfterStepInfo("CloseUpdateInfoFile." & UpdateDir.LongName)
    End Sub
    Public Function HasBinUpdate(UpdateDir As Data.Dir) As Boolean
        Return HasBinUpdate("BinService", UpdateDir)
    End Function
    Public Function HasBinUpdate(ServerBinDir As String, UpdateDir As Data.Dir) As Boolean
        Return HasBinUpdate(ServerBinDir, Nothing, UpdateDir)
    End Function

    ''' <summary>
    ''' Returns True at the first qualifying server file that fails Verify in UpdateDir and, when
    ''' BinaryDir is given, fails there too. Zero-length files, Design@ files and .Log or .xml files
    ''' do not qualify. The listing is fetched outside the main Try, so a failing GetContent leaves
    ''' WebFileIds Nothing and yields False. Exceptions are shown through cc.Do.Msg with the step
    ''' reached.
    ''' </summary>
    Public Function HasBinUpdate(ServerBinDir As String, BinaryDir As Data.Dir, UpdateDir As Data.Dir) As Boolean
        Dim Step1 As Integer
        Dim WebFileIds() As WebFileId = Nothing
        Try
            WebFileIds = GetContent(ServerBinDir, "*.*")
        Catch ex As Exception
        End Try
        Try
            Step1 = 1
            Application.IsLogging = False
            Application.Log("HasBinUpdate.ServerBinDir", ServerBinDir)
            If BinaryDir Is Nothing Then Application.Log("HasBinUpdate.BinaryDir", "Nothing") Else Application.Log("HasBinUpdate.BinaryDir", BinaryDir.LongName)
            Application.Log("HasBinUpdate.UpdateDir", UpdateDir.LongName)
            Step1 = 2
            If WebFileIds IsNot Nothing Then
                For Each ServerFile As Object In WebFileIds
                    If ServerFile.Length > 0 AndAlso Not ServerFile.Id.ToString.StartsWith("Design@", StringComparison.CurrentCultureIgnoreCase) Then
                        Step1 = 3
                        Application.Log("HasBinUpdate.WebFileId.Length", ServerFile.Length.ToString)
                        Dim UpFile As Data.File = UpdateDir.File(ServerFile.Id.ToString)
                        Step1 = 4
                        If Not UpFile.IsExt("Log") AndAlso Not UpFile.IsExt("xml") Then ' ignore Log-files for update
                            Step1 = 5
                            If Not UpFile.Verify(ServerFile.Length, ServerFile.Time) Then
                                Step1 = 6
                                If IsNothing(BinaryDir) Then
                                    Application.Log("HasBinUpdate.BinaryDir", "BinaryDir is nothing > return true")
                                    Return True
                                End If
                                Step1 = 7
                                UpFile = BinaryDir.File(ServerFile.Id.ToString)
                                If Not UpFile.Verify(ServerFile.Length, ServerFile.Time) Then
                                    Application.Log("HasBinUpdate.BinFile OK", UpFile.Name)
                                    Return True
                                End If

                            Else
                                Application.Log("HasBinUpdate.UpdateFile OK", UpFile.Name)
                            End If

                        End If
                    End If

                Next
            End If
            Return HasBinUpdate
        Catch ex As Exception
            cc.Do.Msg("WebClientSyncDir.HasBinUpdate.Step" & Step1, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True at the first server file whose copy in DCUpdateDir fails Verify, or that is
    ''' missing there but merely present in BinaryDCDir. A file missing everywhere does not count as
    ''' an update.
    ''' </summary>
    Public Function HasDCUpdate(ServerDCDirName As String, BinaryDCDir As Data.Dir, DCUpdateDir As Data.Dir) As Boolean
        Dim Step1 As Integer
        Dim BinFiles() As String = Nothing
        Try
            Step1 = 1
            Dim WebFileIds = GetContent(ServerDCDirName, "*.*")
            If WebFileIds IsNot Nothing Then
                Step1 = 2
                For Each DesignFile As Object In WebFileIds
                    Step1 = 3
                    Dim UpFile As Data.File = DCUpdateDir.File(DesignFile.Id.ToString)
                    If UpFile.Exists Then
                        Step1 = 4
                        If Not UpFile.Verify(DesignFile.Length, DesignFile.Time) Then
                            Return True
                        End If
                    ElseIf BinaryDCDir IsNot Nothing Then
                        Step1 = 5
                        UpFile = BinaryDCDir.File(DesignFile.Id.ToString)
                        If UpFile.Exists Then
                            Return True
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            cc.Do.Msg("WebClient.HasDCUpdate.Step" & Step1, ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns True at the first listed Design@*.Zip that is missing in DesignsUpdateDir or fails
    ''' Verify there.
    ''' </summary>
    Public Function HasDesignUpdate(ServerDesignDirName As String, DesignsUpdateDir As Data.Dir) As Boolean
        Dim Step1 As Integer
        Dim BinFiles() As String = Nothing
        Try
            Step1 = 1
            Dim WebFileIds = GetContent(ServerDesignDirName, "Design@*.Zip")
            Step1 = 2
            Application.Log(ServerDesignDirName & " Lade: Design@*.Zip")
            If WebFileIds IsNot Nothing Then
                Step1 = 3
                Application.Log("Count =" & WebFileIds.Length.ToString)
                Step1 = 4
                For Each DesignFile As Object In WebFileIds
                    Step1 = 5
                    Dim DesFile = DesignsUpdateDir.File(DesignFile.Id.ToString)
                    If DesFile.Exists Then
                        If Not DesFile.Verify(DesignFile.Length, DesignFile.Time) Then
                            Return True 'Such des Updates abbrechen
                        End If
                    Else
                        Return True 'Such des updates abbrechen
                    End If
                Next
            End If
        Catch ex As Exception
            cc.Do.Msg("WebClient.HasDesignUpdate.Step" & Step1, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True at the first file that fails Verify in DesignsUpdateDir, or that is missing
    ''' there while BinaryDCDir holds the DLL named for it by UpdateMaster.GetDCDllFileName.
    ''' DesignsMainDir is not read.
    ''' </summary>
    Public Function HasDCDesignUpdate(ServerDesignDirName As String, DesignsMainDir As Data.Dir, DesignsUpdateDir As Data.Dir, BinaryDCDir As Data.Dir) As Boolean
        Dim Step1 As Integer
        Dim BinFiles() As String = Nothing
        Try
            Step1 = 1
            Dim WebFileIds = GetContent(ServerDesignDirName, "Design.*@*.Zip")
            If WebFileIds IsNot Nothing Then
                Step1 = 2
                For Each DesignFile As Object In WebFileIds
                    Step1 = 3
                    Dim DesFile = DesignsUpdateDir.File(DesignFile.Id.ToString)
                    If DesFile.Exists Then
                        Step1 = 4
                        If Not DesFile.Verify(DesignFile.Length, DesignFile.Time) Then
                            Return True 'Such des Updates abbrechen
                        End If
                    Else
                        Step1 = 5
                        Dim DllFileName As String = cc.NorlaRix.Remoting.Update.UpdateMaster.GetDCDllFileName(DesignFile.Id.ToString)
                        If DllFileName > "" Then
                            Step1 = 6
                            Dim MainFile = BinaryDCDir.File(DllFileName)
                            If MainFile.Exists Then
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            cc.Do.Msg("WebClient.HasDCDesignUpdate.Step" & Step1, ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps each tree entry as GetPrivateUpdate does and asks HasBinUpdate without a binary folder;
    ''' returns True at the first subfolder that has an update.
    ''' </summary>
    Public Function HasPrivateUpdate(ServerPrivateDirName As String, UpdateDir As Data.Dir) As Boolean
        Dim Step1 As Integer
        Try
            Step1 = 1
            Dim UpdateDirTree() As String = Nothing
            Try
                UpdateDirTree = GetDirectoryTree(ServerPrivateDirName)
            Catch ex As Exception
            End Try
            Step1 = 2
            If UpdateDirTree IsNot Nothing Then
                Step1 = 3
                For Each UpName In UpdateDirTree
                    Application.IsLogging = False
                    Application.Log("HasPrivateUpdate.Dir", UpName)
                    Step1 = 4
                    Dim UpName1 As String = ""
                    Dim SlashIndex As Integer = UpName.IndexOf("\")
                    If SlashIndex <> 0 Then
                        UpName1 = UpName.Substring(SlashIndex + 1)
                    End If
                    Step1 = 5
                    Dim UpDir As New Data.Dir(UpdateDir.FileDir & UpName1)
                    Step1 = 6
                    If HasBinUpdate(UpName, UpDir) Then
                        Application.IsLogging = False
                        Return True
                    End If

                Next
            End If
        Catch ex As Exception
            cc.Do.Msg("WebClient.HasPrivateUpdate.Step" & Step1, ex)
        End Try
        Application.IsLogging = False
    End Function

    ''' <summary>
    ''' Sums Length over all ids, zero-length ones included, into the directory event args, and
    ''' resets the shared progress object.
    ''' </summary>
    Private Sub SetTransferSums(WebFileIds() As WebFileId, Args As DirTransferEventArgs)
        If WebFileIds Is Nothing Then Return
        'Ermittle Bytes und FileCount
        Dim TotalBytes As Integer
        mArgs = Nothing
        For Each UpFile As Object In WebFileIds
            TotalBytes += UpFile.Length
        Next
        Args.TotalBytes = TotalBytes
        Args.NumberOfFiles = WebFileIds.Length
    End Sub

    Private mArgs As ProgressionBeforeEventArgs
    ''' <summary>
    ''' Shared progress args, created on demand; callers set mArgs to Nothing to start fresh totals.
    ''' Locals named Args in some methods hide this function there.
    ''' </summary>
    Private Function Args() As ProgressionBeforeEventArgs
        If mArgs Is Nothing Then
            mArgs = New ProgressionBeforeEventArgs
        End If
        Return mArgs
    End Function

    ''' <summary>
    ''' Uses the application's binary folder as the local source.
    ''' </summary>
    Private Function GetBinFiles(ServerDir As String, UpdateDir As Data.Dir) As Boolean
        Log("GetBinFiles.Above")
        GetBinFiles = GetBinFiles(ServerDir, UpdateDir, Application.BinDir)
    End Function

    ''' <summary>
    ''' Makes two passes over the server list, skipping zero-length entries and names outside
    ''' UpdateDir. The first pass copies a missing update file from BinDir when that copy verifies,
    ''' and counts files that still fail Verify in both UpdateDir and BinDir. The second pass copies
    ''' a verified BinDir file over an outdated update file and downloads everything else, with one
    ''' retry each. Returns True when a download succeeded.
    ''' </summary>
    Private Function GetBinFiles(ServerDir As String, UpdateDir As Data.Dir, BinDir As Data.Dir) As Boolean
        Dim Step1 As Integer
        Dim IsUpdated As Boolean
        Dim TotalBytes As Integer
        Dim FilCount As Integer
        Dim FileNum As Integer
        Try
            Log("GetBinFiles")
            DoBeforeStepInfo("GetBinFiles." & ServerDir)
            Step1 = 1
            Dim Args1 As New DirTransferEventArgs(ServerDir, False)
            RaiseEvent DirTransfer(Me, Args1)
            If Args1.Cancel Then
                Return False
            End If
            Dim WebFileIds() As WebFileId = Nothing
            Step1 = 2
            Try
                WebFileIds = GetContent(ServerDir, "*.*")
                Step1 = 3
                mArgs = Nothing
                SetTransferSums(WebFileIds, Args1)


            Catch ex As Exception
            End Try
            Step1 = 4
            If Not WebFileIds Is Nothing And UpdateDir.Create Then
                Step1 = 5
                'Ermittle Bytes und FileCount
                For Each UpFile As Object In WebFileIds
                    If UpFile.Length > 0 AndAlso IsInsideDir(UpdateDir.FileDir, UpFile.Id.ToString) Then
                        Step1 = 6
                        Dim sf As Data.File = UpdateDir.File(UpFile.Id.ToString)
                        If Not sf.Exists Then
                            Step1 = 7
                            ' From the first missing update file on, a Nothing BinDir is replaced
                            ' by Application.BinDir for the rest of this call, the second pass
                            ' included.
                            If BinDir Is Nothing Then
                                Log("Bin is nothing")
                                BinDir = Application.BinDir
                            Else
                                Log("Bin", BinDir.LongName)
                            End If
                            Log("cc.Bin", Application.BinDir.LongName)
                            Step1 = 8
                            Dim bf As Data.File = BinDir.File(sf.Name)
                            Step1 = 9
                            Log("BinFile", bf.Name)
                            Log("Exists", bf.Exists)
                            Log("Verify", bf.Verify(UpFile.Length, UpFile.Time))
                            Step1 = 10
                            If bf.Exists AndAlso bf.Verify(UpFile.Length, UpFile.Time) Then
                                If bf.Copy(sf).Done Then
                                    Log("Copy", True)
                                Else
                                    Log("Copy", False)
                                    Log("Error", bf.LastErr)
                                End If
                            End If
                        Else
                            Log("UpdateFile.Exists", UpFile.id.ToString)
                        End If
                        Step1 = 11
                        If Not sf.Verify(UpFile.Length, UpFile.Time) Then
                            'Gilt für Design
                            Dim GetFromServerFile As Boolean = False
                            If IsNothing(BinDir) Then
                                GetFromServerFile = True
                            Else
                                Dim bf As Data.File = BinDir.File(UpFile.Id.ToString)
                                If Not bf.Verify(UpFile.Length, UpFile.Time) Then
                                    GetFromServerFile = True
                                End If
                            End If
                            If GetFromServerFile Then
                                TotalBytes += UpFile.Length
                                FilCount += 1
                            End If


                        End If
                        Step1 = 12
                    End If
                Next
                Step1 = 13
                ' With nothing to fetch, returns False before any progress event, even if files
                ' were copied from BinDir.
                If FilCount = 0 Then
                    Return False
                End If
                Args.mNumberOfFiles = FilCount
                Args.mTotalBytes = TotalBytes

                ' Handlers see the totals before any download and can cancel the whole run.
                RaiseEvent BeforeProgressInfo(Me, Args)
                If Args.Cancel Then
                    Return False
                End If

                Step1 = 14
                For Each UpFile As Object In WebFileIds
                    If UpFile.Length > 0 AndAlso IsInsideDir(UpdateDir.FileDir, UpFile.Id.ToString) Then
                        Step1 = 15
                        Dim UpF As Data.File = UpdateDir.File(UpFile.Id.ToString)
                        If Not UpF.Verify(UpFile.Length, UpFile.Time) Then
                            Dim GetFromServerFile As Boolean = False
                            Step1 = 16
                            If IsNothing(BinDir) Then
                                GetFromServerFile = True
                            Else
                                Dim bf As Data.File = BinDir.File(UpFile.Id.ToString)
                                ' Copies only over an existing update file; a missing one whose
                                ' BinDir copy verifies was already handled by the first pass.
                                If bf.Verify(UpFile.Length, UpFile.Time) Then
                                    If UpF.Exists Then
                                        bf.Copy(UpdateDir)
                                    End If
                                Else
                                    GetFromServerFile = True
                                End If
                            End If
                            Step1 = 17
                            If GetFromServerFile Then

                                Dim wfid As New cc.NorlaRix.Remoting.Web.WebFileId(UpFile.Id, UpFile.Length, UpFile.Time)
                                Dim Args2 As New FileTransferBeforeEventArgs(wfid, False)
                                Args2.mNumberOfFiles = FilCount
                                FileNum += 1
                                Args.mNumberOfFile = FileNum
                                Args2.mNumberOfFiles = FileNum
                                RaiseEvent BeforeFileTransfer(Me, Args2)
                                If Args2.Cancel Then
                                    Return False
                                End If
                                Step1 = 18

                                Dim GotFile = GetFile(ServerDir, UpFile, UpdateDir)
                                If GotFile Is Nothing Then
                                    Args2.SetRetry(1)
                                    RaiseEvent BeforeFileTransfer(Me, Args2)
                                    If Args2.Cancel Then
                                        Return False
                                    End If
                                    GotFile = GetFile(ServerDir, UpFile, UpdateDir)
                                    If GotFile Is Nothing Then
                                        ' A second failure subtracts the file's length from this
                                        ' file's transfer count.
                                        Args2.mBytesTransfered -= UpFile.length
                                    End If
                                End If
                                Step1 = 19
                                If Not GotFile Is Nothing Then
                                    Step1 = 191
                                    RaiseEvent AfterFileTransfer(Me, Args2)
                                    Step1 = 192
                                    IsUpdated = True
                                Else
                                    Args2.Ex = New System.Exception("Error getting file from server")
                                End If
                                Step1 = 20
                            End If
                        End If
                    End If
                Next
                Step1 = 210
                ' Progress and directory completion events fire once after the loop; a cancel from
                ' the completion event still turns the result into False.
                RaiseEvent AfterProgressInfo(Me, Args)
                Args1.mCompleted = True
                Step1 = 21
                RaiseEvent DirTransfer(Me, Args1)
                DoAfterStepInfo("GetBinFiles." & ServerDir)
                If Args1.Cancel Then
                    Return False
                End If
                Return IsUpdated
            End If

        Catch ex As Exception
            cc.Do.Msg("WebClientSyncDir.GetBinFiles.Step" & Step1, ex)

        End Try
    End Function


    ''' <summary>
    ''' Raises BeforeStepInfo with a step name; exceptions from handlers are shown through cc.Do.Msg
    ''' instead of reaching the caller.
    ''' </summary>
    Protected Sub DoBeforeStepInfo(Pars As String)
        Try
            Dim Args As New StringBeforeEventArgs(Pars)
            RaiseEvent BeforeStepInfo(Me, Args)
        Catch ex As Exception
            cc.Do.Msg("DoBeforeStepInfo", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Counterpart raised after a step, carrying the same step name.
    ''' </summary>
    Protected Sub DoAfterStepInfo(Pars As String)
        Try
            Dim Args As New StringEventArgs(Pars)
            RaiseEvent AfterStepInfo(Me, Args)
        Catch ex As Exception
            cc.Do.Msg("DoAfterStepInfo", ex)
        End Try
    End Sub
End Class
End Namespace
