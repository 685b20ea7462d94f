Imports System.ComponentModel
Imports System.Web.Services
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Security

Namespace cc.NorlaRix.Remoting.Web
''' <summary> class WebService
''' <para>    Provides stateful Web Services for copying File to and from a Web Application
''' </para>
''' <para>
''' </para>
''' </summary>
<System.Web.Services.WebService(Namespace:="http://Update.example")> _
Public Class WebService : Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Default of 180 minutes held on each service object. The timeout check in IsAuthenticated
    ''' reads the application-state entry "SessionTimeOutMins" into a local of the same name, and
    ''' uses 60 when that entry is zero or not numeric.
    ''' </summary>
    Public SessionTimeOutMins As Integer = 180
    ''' <summary>
    ''' Holds the reason for the latest failed check in IsAuthenticated: "wrong Password", "Timeout
    ''' minutes=n", "Passport is nothing" or an exception message. Authenticate clears it before its
    ''' second attempt. It lives on the service object, so it is not shared between requests the way
    ''' LastErr is.
    ''' </summary>
    Protected Friend AuthResult As String
    ''' <summary>
    ''' Suffix added to a file id when its content travels compressed. GetPartialFile and GetWebFile
    ''' append it on the way out. SendPartialFileEnd and SendWebFile look for it on the way in to
    ''' decide whether to run the registered compressor's Decompress.
    ''' </summary>
    Private CompressedExt As String = "CompressedWebFile"

#Region " Web Services Designer Generated Code "

    ' This call is required by the Web Services Designer.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    'Required by the Web Services Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.
    'Do not modify it using the code editor.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' ASMX creates a service object for each request, so the instance caches below (mBinDir,
    ''' mLogDir, mLogFile, mTempDir) last for one call. Application state keeps passports, base
    ''' directory, log settings and LastErr across calls. The license key is set before any Data or
    ''' Crypt object is created.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call
        NorlaRix.License.Licenser(Of Data.Licenser).LicenseKey = "YOUR-LICENSE-KEY"
    End Sub

#Region " Passport "

    ''' <summary>
    ''' Per-user login record kept in application state. Hallo stores it under the UserId with Ok
    ''' False. Authenticate checks the hash, sets Ok, and moves it under the PassId key.
    ''' IsAuthenticated finds it by PassId for every later call. LogOff removes it. A record still
    ''' keyed by UserId never satisfies IsAuthenticated.
    ''' </summary>
    Protected Friend Class Passport

        Public AppId As String
        Public FirmId As String
        Public Name As String
        ''' <summary>
        ''' Random per-login value returned by Hallo. The client proves it knows it by sending
        ''' Crypt.Hash.GetHashCode(UserId &amp; Salt) as PassId.
        ''' </summary>
        Public Salt As String
        ''' <summary>
        ''' Set to True only in Authenticate, after the PassId matched the hash in time.
        ''' </summary>
        Public Ok As Boolean
        ''' <summary>
        ''' Set to Now by Hallo. Authenticate requires it to be less than 3 minutes old, then resets
        ''' it to Now. IsAuthenticated measures the session timeout from that moment and never
        ''' refreshes it, so a session expires a fixed time after login, not after the last
        ''' activity.
        ''' </summary>
        Public Time As Date

        Public Sub New()
        End Sub

        ''' <summary>
        ''' FirmId is not a parameter here; Hallo assigns it right after construction.
        ''' </summary>
        Public Sub New(ByVal AppId As String, ByVal Name As String, ByVal Salt As String, ByVal Time As Date)
            Me.AppId = AppId
            Me.Name = Name
            Me.Salt = Salt
            Me.Time = Time
        End Sub

    End Class

#End Region

#Region " Log Application "
    ''' <summary>
    ''' Writes every application-state entry to the log, but only when "IsLogAppCache" or
    ''' "IsLogAuth" holds "1". Passports are logged field by field with the salt masked. Dir entries
    ''' are logged by LongName, strings as they are, and anything else by ToString. Each entry has
    ''' its own Try, so one entry that fails to format logs its message and the loop goes on.
    ''' </summary>
    Private Sub LogAppCache(ComingFrom As String)
        Dim v As Object
        Dim vp As Passport
        ' A missing key yields Nothing, and the late-bound comparison treats it as an empty
        ' string, so the test is False instead of throwing.
        If Application("IsLogAppCache") = "1" OrElse Application("IsLogAuth") = "1" Then
            Log(">", "")
            Log("AppCache.From", ComingFrom)
            Log("AppCache.Application.Count", CStr(Application.Count))
            ' Counts only Passport entries, so the log numbers users 1, 2, 3 even when other
            ' entries are mixed in between them.
            Dim NUser As Integer
            For Each a As Object In Application

                Try
                    ' The inner Try keeps a key whose ToString fails from skipping the value
                    ' logging below.
                    Try
                        Log("AppCache.ArgName=" + a.ToString())
                    Catch ex As Exception
                    End Try
                    v = Application.Item(a)
                    If (TypeOf v Is Passport) Then
                        NUser += 1
                        vp = v
                        Log("AppCache.Type=Passport")
                        Log("AppCache.User " + CStr(NUser) + ":")
                        Log("AppCache.AppId", vp.AppId)
                        Log("AppCache.FirmId", vp.FirmId)
                        Log("AppCache.Ok", CStr(vp.Ok))
                        ' The salt is masked because it, with the UserId, is enough to derive the
                        ' PassId.
                        Log("AppCache.Salt", "***")
                        Log("AppCache.Time", CStr(vp.Time))
                    ElseIf (TypeOf v Is Data.Dir) Then
                        Dim d As Dir = v
                        Log("AppCache.Type=Dir")
                        Log("AppCache." & a, d.LongName)
                    ElseIf (TypeOf v Is String) Then
                        Log("AppCache.Type=String")
                        Log("AppCache." & a, CStr(v))
                    Else
                        Log("AppCache.Type=Object")
                        Log("AppCache." & a, v.ToString())
                    End If
                Catch ex As Exception
                    ' Runs for any entry whose value throws while being read or formatted; the For
                    ' Each then continues with the next key.
                    Log("AppCache." & a & ".Ex:", ex.Message())
                End Try
            Next
            Log(">", "")

        End If

    End Sub

#End Region

#Region " Authentication "

    ''' <summary> Hallo
    ''' <para>   hello do create the salt
    ''' </para>
    ''' </summary>
    ''' <param name="AppId"></param>
    ''' <param name="UserId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Hallo(ByVal AppId As String, ByVal UserId As String) As String
        ' Passes an empty FirmId, so passports created through Hello and HelloYou always carry an
        ' empty FirmId.
        Return Hallo(AppId, String.Empty, UserId)
    End Function

    ''' <summary>
    ''' Issues a fresh salt and parks a pending Passport under the UserId in application state. A
    ''' second Hallo for the same UserId replaces the first, so only the newest salt can complete
    ''' Authenticate. BaseDir(AppId) is resolved so the directory exists before Authenticate checks
    ''' it. The salt is returned even if storing or logging threw, because the Return follows the
    ''' Try.
    ''' </summary>
    Public Function Hallo(ByVal AppId As String, ByVal FirmId As String, ByVal UserId As String) As String
        ' Sixteen bytes (indices 0 to 15) from the cryptographic generator. They make each salt
        ' different even for repeated calls with the same AppId.
        Dim RandomBytes(15) As Byte
        Using Rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
            Rng.GetBytes(RandomBytes)
        End Using
        ' The salt is built before the empty-argument check, so the random draw and hash run even
        ' for requests that are then refused.
        Dim Salt As String = Crypt.Hash.AuthHash(Convert.ToBase64String(RandomBytes) & AppId, 6)
        Try
            ' Uses non-short-circuit Or. A Nothing argument also compares equal to "" in VB, so
            ' missing ids return an empty string and store no passport.
            If AppId = "" Or UserId = "" Then Return String.Empty

            Dim Passport As New Passport(AppId, UserId, Salt, Now)
            Passport.FirmId = FirmId
            ' Keyed by the bare UserId. If a UserId ever equals another application-state key,
            ' such as "LastErr" or "BaseDir", this overwrites that entry.
            Application.Item(UserId) = Passport
            ' Only the side effect matters here: the application-wide base directory is created
            ' and stored if it was not yet set.
            BaseDir(AppId)
            LogAppCache("Hallo")
            If Application("IsLogAuth") = "1" Then
                Log("WebService.Passport.Created", UserId)
                Log("WebService.Hallo.AppId", AppId)
                Log("WebService.Hallo.FirmId", FirmId)
                Log("WebService.Hallo.UserId", UserId)
            End If

        Catch ex As Exception
            ' LastErr is application-wide, so this message replaces whatever error another user's
            ' call left there.
            LastErr = ex.Message
            Log("WebService.Hallo.Exception", LastErr)
        End Try
        Return Salt
    End Function

    ''' <summary> Hello
    ''' <para>   creates the salt without a password, for a user whose account is Anonymus
    ''' </para>
    ''' </summary>
    <WebMethod(Description:="Get Authentication argument")> _
    Public Function Hello(ByVal AppId As String, ByVal UserId As String) As String
        ' Looks up the account without checking a password. Only users whose stored account type
        ' is exactly "Anonymus" get a salt; every other user, and unknown users, get an empty
        ' string.
        If GetUserAccount(AppId, UserId, String.Empty, False) = "Anonymus" Then
            Return Hallo(AppId, UserId)
        End If
        Return String.Empty
    End Function
    <WebMethod(Description:="Log the authentication steps")> _
    Public Sub SetDebugMode(ByVal UserId As String)
        ' Turns on authentication logging for the whole application. No credentials are needed,
        ' and no code in this class ever sets the flag back.
        Application("IsLogAuth") = "1"
        Log("WebService.SetDebugMode.UserId", UserId)
    End Sub
    <WebMethod(Description:="Write a trace line into the log")> _
    Public Sub Trace(ByVal PassId As String, ByVal AppId As String, ByVal DirName As String, ByVal Args As String)
        ' Logs under a key built from AppId and DirName, and only when the PassId currently
        ' authenticates. Otherwise the call does nothing and reports nothing to the caller.
        If IsAuthenticated(PassId) Then Log("WebService.Trace." & AppId & "." & DirName, Args)
    End Sub
    ''' <summary> HelloYou
    ''' <para> checks the password of valid User and returns the Salt ( = Authentication code)
    ''' </para>
    ''' <para>   when User is not known or password incorrect returns String.Empty
    ''' </para>
    ''' <para>Every WebService after need the PassId when the User is already authenticated
    ''' </para>
    ''' </summary>
    ''' <param name="AppId">
    ''' </param>
    ''' <param name="UserId">
    ''' </param>
    ''' <param name="Password">
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <WebMethod(Description:="Get full Authentication argument")> _
    Public Function HelloYou(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As String
        ' AcceptAnonymus is True, so any account other than "Disabled" passes as long as UserId
        ' and Password match an entry in the user file.
        If CheckUserLogin(AppId, UserId, Password, True) Then
            Return Hallo(AppId, UserId)
        End If
        Return String.Empty
    End Function
    <WebMethod(Description:="Authenticate the User")> _
    Public Function Authenticate(ByVal UserId As String, ByVal PassId As String) As Boolean
        ' Login takes two steps. If PassId already names a valid passport, it returns True at
        ' once. Otherwise it recomputes the hash of UserId and the pending passport's salt and
        ' compares it with PassId. For example, a passport created by Hallo two minutes earlier
        ' passes; one created four minutes earlier fails and stays under the UserId. On success
        ' the base directory must also resolve.
        Dim IsLogAuth As Boolean
        Try
            IsLogAuth = Application("IsLogAuth") = "1"
            If IsLogAuth Then
                Log("WebService.Athenticate.UserId", UserId)
                Log("WebService.Athenticate.PassId", "***")
                Log("WebService.Athenticate.TimeOut", CStr(Application("SessionTimeOutMins")))
            End If
            ' Nothing compares equal to "" in VB, so absent arguments also return False.
            If UserId = "" Or PassId = "" Then Return False
            ' Lets a client call Authenticate again with a PassId it already holds. That call also
            ' writes the failure reason into AuthResult and LastErr, which the next two lines
            ' clear.
            If IsAuthenticated(PassId) Then Return True
            AuthResult = ""
            LastErr = ""
            Log("WebService.Athenticate.FirstAttempt", "FAILED")
            ' The implicit cast throws if the UserId key holds a value that is not a Passport; the
            ' Catch below then returns False.
            Dim Passport As Passport = Application(UserId)
            If Application("IsLogAuth") = "1" Then
                Log("WebService.Athenticate.SecondAttempt", "ForCreation")
                Log("WebService.Athenticate.SeachPassportFor", UserId)
            End If

            If Not IsNothing(Passport) Then
                Log("WebService.Athenticate.Passport", "Found")

                ' Must produce the same hash the client computed from the salt returned by Hallo.
                ' This value becomes the application-state key for the rest of the session.
                Dim Key As String = Crypt.Hash.GetHashCode(UserId & Passport.Salt)

                If PassId.Equals(Key) Then
                    ' The salt must be used within 3 minutes of Hallo. A late attempt leaves the
                    ' passport pending, and a new Hallo is needed.
                    If Passport.Time.AddMinutes(3) > Now Then
                        Passport.Ok = True
                        Passport.Time = Now
                        ' Removing the UserId entry before storing under Key means a replayed
                        ' Authenticate can only succeed through the IsAuthenticated shortcut
                        ' above, never by matching the salt again.
                        Application.Remove(UserId)
                        Application.Item(Key) = Passport
                        If Application("IsLogAuth") = "1" Then
                            Log("WebService.Athenticate.PassIdAssigned", "***")
                            Log("WebService.Athenticate.Passport.CompleteFor", UserId)
                            LogAppCache("Authenticate")
                        End If
                        ' d is declared as Object, so the LongName call below is resolved at run
                        ' time. The Dir stays Nothing when the base directory could not be
                        ' created.
                        Dim d As Object = BaseDir(Passport.AppId)
                        If IsNothing(d) Then
                            Log("WebService.Athenticate.BaseDir", "BaseDir is NOTHING - FAILED")
                        Else
                            Log("WebService.Athenticate.BaseDir.Set", d.LongName())
                            Return True
                        End If
                    End If
                End If
            Else
                If IsLogAuth Then Log("WebService.Athenticate.Passport", "MISSING")
                LogAppCache("Authenticate")
            End If

        Catch ex As Exception
            LastErr = "Error: " & ex.Message()
            Log("Authenticate.Exception", LastErr)
        End Try

        ' Reached for a wrong key, an expired 3-minute window, a missing passport, a missing base
        ' directory, or any exception.
        Return False 'Not Authenticated
    End Function
    <WebMethod(Description:="Is the User authenticated")> _
    Public Function IsAuthenticated(ByVal PassId As String) As Boolean
        ' Returns True only when a passport is stored under PassId, Ok is set, and the passport
        ' time plus the timeout is still later than Now. The early exits leave the function's
        ' implicit result False. For example, with no timeout entry (60 minutes), a check 59
        ' minutes after Authenticate passes and one at 60 minutes fails, because the comparison is
        ' strict.
        Try
            If PassId = "" Then
                Log("WebService.IsAuthenticated", "missing PassId")
                Exit Function
            End If
            ' The cast throws if PassId matches a key holding something else, such as "LastErr";
            ' the Catch then returns False.
            Dim Passport As Passport = Application(PassId)
            ' Every call turns on authentication logging application-wide, so the test right after
            ' it, and the IsLogAuth tests in the other methods, hold from the first
            ' IsAuthenticated call on.
            Application("IsLogAuth") = "1"
            If Application("IsLogAuth") = "1" Then
                Log("", "")
                Log("WebService.IsAuthenticated.SearchPassportFor", "***")
            End If
            If Not IsNothing(Passport) Then
                ' Val reads a missing or non-numeric entry as 0, and zero falls back to 60
                ' minutes.
                Dim SessionTimeOutMins As Integer = CInt(Val(Application("SessionTimeOutMins")))
                If SessionTimeOutMins = 0 Then SessionTimeOutMins = 60
                IsAuthenticated = Passport.Ok And Passport.Time.AddMinutes(SessionTimeOutMins) > Now
                If Not IsAuthenticated Then
                    ' The two checks are independent. When both hold, the timeout message
                    ' overwrites "wrong Password" in AuthResult and LastErr.
                    If Not Passport.Ok Then
                        AuthResult = "wrong Password"
                        LastErr = AuthResult
                        Log("WebService.IsAuthenticated.PassportNotOk: FAILED", AuthResult)
                    End If
                    If Passport.Time.AddMinutes(SessionTimeOutMins) <= Now Then
                        AuthResult = "Timeout minutes=" & SessionTimeOutMins
                        LastErr = AuthResult
                        Log("WebService.IsAuthenticated.TimeOut: FAILED", AuthResult)
                    End If
                End If
                If IsAuthenticated Then
                    If Application("IsLogAuth") = "1" Then
                        Log("WebService.IsAuthenticated.Successfull", "AUTHENTICATED")
                    End If
                End If

                ' Exit Function returns the value already assigned to the function name above.
                Exit Function
            End If

            ' Reached for an unknown PassId, one already logged off, or one whose passport is
            ' still pending under the UserId.
            Log("WebService.IsAuthenticated.PassportFound", "FAILED")
            LogAppCache("IsAuthenticated")

            AuthResult = "Passport is nothing"
            LastErr = AuthResult
            Log("WebService.IsAuthenticated.PassPortIsNothing:", AuthResult)
            If Application("IsLogAuth") = "1" Then Log("", "")

        Catch ex As Exception
            LastErr = ex.Message()
            AuthResult = LastErr
            Log("WebService.IsAuthenticated.Ex: FAILED", AuthResult)
        End Try
    End Function
    <WebMethod(Description:="GetAppState")> _
    Public Function GetAppState(ByVal Password As String) As String
        ' Both branches report the number of application-state entries; the password only changes
        ' the wording.
        If Password = "YOUR-DEV-PASSWORD" Then
            Return "Count=" & CStr(Application.Count)
        End If
        Return "Password=" & Password & " invalid: " & CStr(Application.Count)
    End Function
    ''' <summary>
    ''' Turns the account type from GetUserAccount into a yes or no. An empty result (unknown user,
    ''' wrong or empty password, or unreadable user file) takes no Return and yields the default
    ''' False. "Disabled" is always refused. With AcceptAnonymus every other type passes; without
    ''' it, "Customer" and "Anonymus" are refused too.
    ''' </summary>
    Public Function CheckUserLogin(ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal AcceptAnonymus As Boolean) As Boolean
        Dim Account As String = GetUserAccount(AppId, UserId, Password)
        ' A String compared with > "" is True only when it is non-empty; Nothing counts as empty.
        If Account > "" Then
            If Account = "Disabled" Then
                Return False
            ElseIf AcceptAnonymus Then
                Return True
            End If
            Return Not (Account = "Customer" Or Account = "Anonymus")
        End If
    End Function
    <WebMethod(Description:="Get User Account Type")> _
    Public Function GetUserAccount(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As String
        ' The public method always checks the password, so Hello's password-free lookup is
        ' reachable only through the private overload.
        Return GetUserAccount(AppId, UserId, Password, True)
    End Function
    ''' <summary>
    ''' Reads the application's user list from an encrypted DataBox file named after the AppId,
    ''' stored in the base directory. It returns the Account of the first entry whose UserId
    ''' matches, and whose Password matches when IsCheckPassword is set. An entry with the right
    ''' UserId but a wrong password does not stop the search; later entries with the same UserId are
    ''' still tried. Any failed precondition gives an empty string.
    ''' </summary>
    Private Function GetUserAccount(ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal IsCheckPassword As Boolean) As String
        If Not (AppId = "" Or UserId = "" Or (IsCheckPassword And Password = "")) Then
            ' Clearing the stored base directory makes BaseDir(AppId) rebuild it from this AppId.
            ' The entry is application-wide, so after this call every other request also resolves
            ' paths under this AppId's directory.
            Application("BaseDir") = Nothing
            If Not IsNothing(BaseDir(AppId)) Then
                ' The decryption key is derived from AppId, so each application's user file is
                ' opened with a key of its own.
                Dim ck As New Crypt.CrypterKey("NorlaRix.License", AppId & "YOUR-CRYPTER-KEY-SALT")
                Dim Crypter As New Crypt(ck)
                Dim db As New Data.DataBox("LicensingUsers", BaseDir().FileDir & AppId & ".LicUsers", Crypter)
                ' The file must name the same AppId it was opened for before its users are
                ' searched.
                If db.Value("AppId") = AppId Then
                    db = db.Box("Users")
                    For Each User As Data.DataBox In db.Boxes
                        If User.Value("UserId") = UserId Then
                            ' OrElse skips the password comparison entirely when IsCheckPassword
                            ' is False.
                            If Not IsCheckPassword OrElse User.Value("Password") = Password Then
                                Return User.Value("Account")
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return String.Empty
    End Function
    <WebMethod(Description:="LogOff the User")> _
    Public Sub LogOff(ByVal PassId As String)
        Try
            ' A value under PassId that is not a Passport makes this cast throw. The Catch records
            ' it, and nothing is removed.
            Dim Passport As Passport = Application(PassId)
            If Passport IsNot Nothing Then
                ' Only the authenticated entry keyed by PassId is removed. A pending passport
                ' still stored under a UserId stays until a new Hallo replaces it.
                Application.Remove(PassId)
            End If
            If Application("IsLogAuth") = "1" Then
                Log("WebService.LogOf.PassId", "***")
                Log("", "")
                Log("", "")
            End If
        Catch ex As Exception
            LastErr = ex.Message()
            Log("LogOff.Exception", LastErr)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a PassId back to the UserId stored in the passport's Name. A missing key or a
    ''' non-Passport value gives an empty string.
    ''' </summary>
    Public Function UserIdOf(ByVal PassId As String) As String
        Try
            Dim Passport As Passport = Application(PassId)
            If Passport IsNot Nothing Then
                Return Passport.Name
            End If
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

#End Region

#Region " Service Information "

    Private mURL As String

    ''' <summary>
    ''' Stored on the service object, so it holds a value only if it was set during the same
    ''' request. GetInfo copies it into WSInfo.URL.
    ''' </summary>
    Public Property URL() As String
        Get
            Return mURL
        End Get
        Set(ByVal Value As String)
            mURL = Value
        End Set
    End Property

    ''' <summary>
    ''' provides host-informations, version of web-service and asserbly. Includes Read/Write access rights and creates TEMP-Dir (deletes TEMP)
    ''' </summary>
    ''' <param name="PassId">
    ''' </param>
    ''' <returns></returns>
    ''' <remarks>With the empty call of String.Empty this Service can be used to test if the expected version is hosted
    ''' </remarks>
    <WebMethod(Description:="Get Service Information")> _
    Public Function GetInfo(ByVal PassId As String, ByVal DevPw As String) As WSInfo
        ' The developer password unlocks the base-directory checks and the process user name.
        ' Other callers get an empty BaseDir and, when their PassId has a passport, that
        ' passport's user name.
        Dim IsDev As Boolean = DevPw = "YOUR-DEV-PASSWORD"

        Dim Passport As Passport
        ' A Structure, so it starts with empty fields, and whatever was filled before an exception
        ' is still returned.
        Dim v As WSInfo
        Try
            Passport = Application(PassId)
            v.Domain = System.Environment.UserDomainName

            If IsDev Then
                ' Me.BaseDir() reads the application-state entry, which is Nothing until a Hallo
                ' or account lookup has set it. LongName then throws, and the outer Catch puts the
                ' exception message into User for developers.
                Dim BaseDir As Dir = Me.BaseDir()
                v.BaseDir = BaseDir.LongName()
                v.DirExists = BaseDir.Exists()
                'UNC & Dir.Access:
                For Each File As File In BaseDir.Files
                    ' DirAccess becomes True at the first file in the base directory that yields
                    ' non-empty content, which shows the files can be read. An empty directory
                    ' leaves it False.
                    If File.Content > "" Then
                        v.DirAccess = True
                        Exit For
                    End If
                Next
            Else
                v.BaseDir = ""
            End If
            ' The inner Try keeps a failure in the authentication or user lookup from losing the
            ' directory details already gathered. Note that IsAuthenticated also turns on
            ' application-wide logging.
            Try
                v.IsAuthenticated = IsAuthenticated(PassId)
                If IsDev Then
                    v.User = Environment.UserName()
                ElseIf Not IsNothing(Passport) Then
                    v.User = Passport.Name
                End If
            Catch ex As Exception
            End Try
            v.URL = URL

        Catch ex As Exception
            If IsDev Then v.User = ex.Message()
        End Try
        Return v
    End Function
    ''' <summary>
    ''' Kept in application state, so it is shared by all users and requests, and the last writer
    ''' wins. The getter's Try turns a failed conversion of the stored value into an empty string.
    ''' </summary>
    Public Property LastErr() As String
        Get
            Try
                Return CStr(Application("LastErr"))
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
        Set(ByVal Value As String)
            Application("LastErr") = Value
        End Set
    End Property

    <WebMethod(Description:="Get Last Error")> _
    Public Function GetLastError(ByVal DevPw As String) As String
        ' A wrong password takes no Return, so the method returns Nothing rather than an empty
        ' string. A Nothing DevPw makes the Equals call throw.
        If DevPw.Equals("YOUR-DEV-PASSWORD") Then
            Return LastErr
        End If
    End Function

#End Region

#Region " Dirs "

    '----------

    Private mBinDir As Dir

    ''' <summary>
    ''' The directory that holds the executing assembly, computed once per service object. Dir is
    ''' first built on the assembly file's path, and Parent then steps up to its folder.
    ''' </summary>
    Public ReadOnly Property BinDir() As Dir
        Get
            If mBinDir Is Nothing Then
                Dim s As String = System.Reflection.Assembly.GetExecutingAssembly.CodeBase
                ' Uri.LocalPath turns the "file:" CodeBase URI into an ordinary local path.
                mBinDir = New Dir(New System.Uri(s).LocalPath) 'remove "file://"
                mBinDir = mBinDir.Parent()
            End If
            Return mBinDir
        End Get
    End Property

    ''' <summary>
    ''' Returns the application-wide base directory and builds it only when none is stored yet. It
    ''' is placed two levels above the assembly file, in a folder named AppId: an assembly under
    ''' Site\bin gives Site\AppId. Once a directory is stored, the AppId argument is ignored until
    ''' GetUserAccount clears the entry. Errors are swallowed, and the stored value, possibly
    ''' Nothing, is returned.
    ''' </summary>
    Public Function BaseDir(ByVal AppId As String) As Dir
        Try
            Dim vBaseDir As Dir = Me.BaseDir()
            If IsNothing(vBaseDir) Then
                Dim s As String = System.Reflection.Assembly.GetExecutingAssembly.CodeBase
                vBaseDir = New Dir(New System.Uri(s).LocalPath) 'remove "file://"
                vBaseDir = New Dir(vBaseDir.Parent.Parent.FileDir & AppId)
                vBaseDir.Create()
                If Application("IsLogAuth") = "1" Then
                    Log("WebService.BaseDir", vBaseDir.LongName)
                    If Not vBaseDir.Exists Then
                        Log("WebService.BaseDir", "Creation FAILED")
                    End If
                End If
                ' A failed creation returns Nothing without storing anything, so the next call
                ' tries again.
                If Not vBaseDir.Exists Then Return Nothing Else Application("BaseDir") = vBaseDir
            End If

        Catch ex As Exception
        End Try
        Return BaseDir()
    End Function
    Public Function BaseDir() As Dir
        Try
            ' The CType fails for a stored value that is not a Dir; the Catch then makes the
            ' function return Nothing.
            Return CType(Application("BaseDir"), Dir)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Resolves a DirName sent by a client. A name containing ":" is used as an absolute path. A
    ''' name that does not already start with the base directory is taken as relative: under the
    ''' base directory, or under its parent when it begins with "\". A name that starts with the
    ''' base directory is used as given. Every result then passes through InBaseDir, which throws
    ''' for anything outside the base directory. For example, with base C:\Site\App1, "Data\In"
    ''' resolves to C:\Site\App1\Data\In, while "C:\Other" throws.
    ''' </summary>
    Private Function SubDir(ByVal DirName As String) As Dir
        Dim Result As Dir
        If DirName.Contains(":") Then
            Result = New Dir(DirName)
        ElseIf Not DirName.ToLower.StartsWith(BaseDir().LongName.ToLower) Then
            If Not DirName.StartsWith("\") Then
                Result = BaseDir().Dir(DirName)
            Else
                Result = BaseDir().Parent.Dir(DirName)
            End If
        Else
            Result = New Dir(DirName)
        End If
        ' Called only for its exception. The returned string is discarded, and the unchanged Dir
        ' is returned.
        InBaseDir(Result.LongName)
        Return Result
    End Function
    ''' <summary>
    ''' Accepts FullName only if it is the base directory itself or lies inside it; otherwise it
    ''' throws UnauthorizedAccessException. GetFullPath resolves "." and ".." first, so
    ''' C:\Site\App1\..\App2\f becomes C:\Site\App2\f and is rejected. The separator appended to
    ''' Root keeps C:\Site\App10 from passing as a child of C:\Site\App1. The comparison ignores
    ''' case, and the input string is returned unchanged, not in its normalised form.
    ''' </summary>
    Private Function InBaseDir(ByVal FullName As String) As String
        Dim Root As String = System.IO.Path.GetFullPath(BaseDir().LongName).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        Dim Target As String = System.IO.Path.GetFullPath(FullName).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        If Target.Equals(Root, StringComparison.OrdinalIgnoreCase) OrElse Target.StartsWith(Root & System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
            Return FullName
        End If
        Throw New UnauthorizedAccessException(FullName)
    End Function
    ''' <summary>
    ''' Points to the BinService subfolder of the base directory. If the base directory does not
    ''' exist, no Return runs and the result is Nothing.
    ''' </summary>
    Public Function BinServiceDir(ByVal AppId As String) As Dir
        Dim ServiceDir As Dir = BaseDir(AppId)
        If ServiceDir.Exists Then
            ServiceDir = ServiceDir.Dir("BinService")
            Return ServiceDir
        End If
    End Function

    ''' <summary>
    ''' Set by the first TempDir call on this service object, and used there to run the old-file
    ''' sweep once per object.
    ''' </summary>
    Private mTempDir As Dir

    ''' <summary>
    ''' Prefers a Temp folder under the base directory. If that cannot be created or is read-only,
    ''' the resolved target directory itself is used, which keeps the temp file in the same path
    ''' check as the destination. The first call on a service object deletes files in the chosen
    ''' folder that are more than a day old.
    ''' </summary>
    Public Function TempDir(ByVal DirName As String) As Dir
        Dim TmpDir As Dir = BaseDir().Dir("Temp")
        If TmpDir.Create Then
            If TmpDir.IsReadOnly Then TmpDir = SubDir(DirName)
        Else
            TmpDir = SubDir(DirName)
        End If
        If mTempDir Is Nothing Then
            mTempDir = TmpDir
            'Delete old TempFiles
            For Each File As Data.File In mTempDir.Files
                ' For example, a partial upload whose temp file was last written 25 hours ago is
                ' deleted. The next SendPartialFileStart then reports -1, and the upload starts
                ' again at part 0.
                If File.LastTime.AddDays(1) < Now Then File.Delete()
            Next
        End If
        Return TmpDir
    End Function

    Private mLogDir As Dir

    ''' <summary>
    ''' Resolution order: this object's cache, then the application-state entry, then candidate
    ''' folders, each tested by writing a file. The candidates are a Log folder two levels above the
    ''' assembly, created if needed; the folder above bin; and the base directory. BinDir is the
    ''' final fallback and is not tested. The getter never writes to application state; only the
    ''' setter shares a choice with later requests.
    ''' </summary>
    Public Property LogDir() As Dir
        Get
            If mLogDir Is Nothing Then
                mLogDir = Application("LogDir")
                If mLogDir Is Nothing Then
                    mLogDir = BinDir.Parent.Parent.Dir("Log")
                    ' mLogDir is set before each TestLog call. The Log call inside TestLog
                    ' re-enters this getter, finds the candidate, and returns it instead of
                    ' recursing, so the LogFile getter caches WebService.Log in the first
                    ' candidate tested.
                    If mLogDir.Create AndAlso TestLog(mLogDir) Then
                        'take this
                    Else
                        mLogDir = BinDir.Parent
                        If Not TestLog(mLogDir) Then
                            mLogDir = BaseDir()
                            ' BaseDir() can still be Nothing here, and TestLog returns False for
                            ' Nothing, so BinDir is then chosen.
                            If Not TestLog(mLogDir) Then 'Last try in BaseDir
                                mLogDir = BinDir
                            End If
                        End If
                    End If
                End If
            End If
            Return mLogDir
        End Get
        Set(ByVal Value As Dir)
            mLogDir = Value
            Application("LogDir") = Value
        End Set
    End Property

    Private mLogFile As LogFile

    ''' <summary>
    ''' Uses this object's cache, then the shared application-state log, and otherwise opens
    ''' WebService.Log in LogDir. Like LogDir, the getter never publishes what it opens; only the
    ''' setter stores into application state.
    ''' </summary>
    Public Property LogFile() As LogFile
        Get
            If mLogFile Is Nothing AndAlso LogDir IsNot Nothing Then
                mLogFile = Application("LogFile")
                If mLogFile Is Nothing Then
                    mLogFile = New LogFile(LogDir.FileDir & "WebService.Log", Data.LogFile.LogFileTypes.LogText)
                End If
            End If
            Return mLogFile
        End Get
        Set(ByVal Value As LogFile)
            mLogFile = Value
            Application("LogFile") = Value
        End Set
    End Property

    ''' <summary>
    ''' Proves a folder is writable. It clears any old Test.txt, writes two lines, and reports
    ''' whether the file then exists, deleting it afterwards. It returns False for Nothing or when
    ''' the first delete fails. The StartLogging line goes to the service log, which may live in a
    ''' different folder.
    ''' </summary>
    Private Function TestLog(ByVal LogDir As Dir) As Boolean
        If LogDir IsNot Nothing Then
            Log("StartLogging", Now.ToString)
            Dim LogFile As New LogFile(LogDir.FileDir & "Test.txt")
            If LogFile.Delete() Then
                LogFile.Log("WS.BinDir", BinDir.LongName)
                LogFile.Log("LogDir", LogDir.LongName)
                TestLog = LogFile.Exists
                LogFile.Delete()
            End If
        End If
    End Function
    ''' <summary>
    ''' Both overloads drop the text without error when no LogFile could be resolved.
    ''' </summary>
    Public Overloads Sub Log(ByVal Text As String)
        Me.Log(Text, "")
    End Sub
    Public Overloads Sub Log(ByVal Text As String, ByVal Value As String)
        If LogFile IsNot Nothing Then Me.LogFile.Log(Text, Value)
    End Sub

    ''' <summary>
    ''' Stored application-wide. When set, downloads are compressed and marked with CompressedExt,
    ''' and uploads carrying that suffix are decompressed.
    ''' </summary>
    Public Property Compressor() As ICompressor
        Get
            Return Application("ICompressor")
        End Get
        Set(ByVal Value As ICompressor)
            Application("ICompressor") = Value
        End Set
    End Property
#End Region

#Region " WebFiles "

    ''' <summary>
    ''' Cleans the content of a directory
    ''' </summary>
    ''' <param name="PassId">
    ''' </param>
    ''' <param name="DirName">
    ''' </param>
    ''' <returns>
    ''' true when cleaning successfull
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    <WebMethod(Description:="Cleans the content of a directory", CacheDuration:=0)> _
    Public Function CleanDirContent(ByVal PassId As String, ByVal DirName As String) As Boolean
        Try
            If Not IsAuthenticated(PassId) Then Return False
            Dim Dir As Dir = SubDir(DirName)
            Dir.DeleteFiles()
            Return Dir.Files.Count = 0
        Catch ex As Exception
            LastErr = "WebFile corrupted: " & ex.Message()
            Log("CleanDirContent.Exception", LastErr)
            Return False
        End Try
    End Function
    <WebMethod(Description:="Start partial File sending", CacheDuration:=0)> _
    Public Function SendPartialFileStart(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As Integer
        If Not IsAuthenticated(PassId) Or WebFileId Is Nothing Then Return -1
        Dim f As File = TempFile(DirName, WebFileId)
        Return TempFilePart(f)
    End Function
    ''' <summary>Send a single partial WebFiles
    '''  </summary>
    '''  <param name="PassId">
    '''  </param>
    '''  <param name="DirName">
    '''  </param>
    '''  <param name="WebFile">
    '''  </param>
    '''  <param name="NthPart"></param>
    '''  <returns>true on success</returns>
    '''  <remarks>partial WebFiles can be sent in parts to keep the SOAP-message small
    ''' </remarks>
    <WebMethod(Description:="Send a partial File", CacheDuration:=0)> _
    Public Function SendPartialFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal NthPart As Integer) As Boolean
        Try
            If Not IsAuthenticated(PassId) Then Return False
            If WebFile Is Nothing Then Return False
            If WebFile.Id.Id Is Nothing Then Return False
        Catch ex As Exception
            LastErr = "WebFile corrupted: " & ex.Message()
            Log("SendPartialFile.Exception", LastErr)
            Return False
        End Try
        Try
            Dim WFId As WebFileId = WebFile.Id
            Dim TempFile As File = Me.TempFile(DirName, WFId)
            ' A mismatch leaves the function's result at its default, False, and records the
            ' reason in LastErr.
            If TempFilePart(TempFile) = NthPart - 1 Then
                TempFile.Add(WebFile.Content)
                Dim TempFileId As New FileId(TempFile.Name)
                ' The part number goes into the name after the underscore. That lets TempFilePart
                ' and the "_*.tmp" search in TempFile recover upload progress without any other
                ' state.
                TempFileId.NamePart(1, "_"c) = NthPart.ToString
                TempFile.Rename(TempFileId.Name)
                ' Success only means the temp file is non-empty after appending; the total length
                ' is checked in SendPartialFileEnd.
                Return (TempFile.Length) > 0
            Else
                LastErr = "Filepart does not match"
                Log("SendPartialFile2.Exception", LastErr)
            End If

        Catch ex As Exception
            LastErr = "Common Error"
            Log("SendPartialFile3.Exception", LastErr)
        End Try

    End Function
    ''' <summary>
    ''' Finishes a chunked upload once the temp file's length equals the length declared in
    ''' WebFileId, which is the size of the assembled, possibly compressed, stream. Uncompressed
    ''' uploads are moved to the target path, stamped with the client's time, and verified.
    ''' Compressed uploads are stamped and verified first, then decompressed, and the first
    ''' extracted file is moved into the target directory. A length mismatch returns False and keeps
    ''' the temp file, so more parts can still arrive.
    ''' </summary>
    <WebMethod(Description:="End partial File sending", CacheDuration:=0)> _
    Public Function SendPartialFileEnd(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal NthPart As Integer) As Boolean
        Try
            If Not IsAuthenticated(PassId) Then Return False
            If WebFileId Is Nothing Then Return False
            If Not SubDir(DirName).Create() Then Return False
        Catch ex As Exception
            LastErr = "WebFile corrupted: " & ex.Message()
            Log("SendPartialFileEnd.Exception", LastErr)
            Return False
        End Try
        Try
            ' The destination path is checked against the base directory before any file is moved.
            Dim FileName As String = InBaseDir(SubDir(DirName).FileDir & WebFileId.Id.ToString)
            Dim TempFile As File = Me.TempFile(DirName, WebFileId)
            If TempFile.Length = WebFileId.Length Then
                Dim Fid As New FileId(WebFileId.Id.ToString)
                ' The plain move is taken when no compressor is registered or the id lacks the
                ' compressed suffix.
                If Not IsCompressor() OrElse Not Fid.IsExt(CompressedExt) Then
                    Dim DestFile As New File(FileName)
                    If TempFile.Move(DestFile.LongName).Done Then
                        If DestFile.Exists Then
                            DestFile.LastTime = WebFileId.Time
                            Return IsSameVersion(DestFile, WebFileId)
                        End If
                    End If
                Else
                    ' Stamping the temp file with the declared time first lets IsSameVersion
                    ' compare length and time on the still-compressed data.
                    TempFile.LastTime = WebFileId.Time
                    If IsSameVersion(TempFile, WebFileId) Then
                        Dim Files As Data.Files = Compressor.Decompress(TempFile)
                        Dim DestFile As File
                        If Files.Count <> 0 Then
                            DestFile = Files(0)
                        Else
                            ' If decompression yields no files, the compressed temp file itself is
                            ' moved into the target directory.
                            DestFile = TempFile
                        End If
                        If DestFile.Move(SubDir(DirName)).Done Then Return True
                        ' Runs only when the move failed, and discards the temp file, so the
                        ' client must resend every part.
                        TempFile.Delete()
                    End If
                End If
            End If
        Catch ex As Exception
            LastErr = "Common Error"
            Log("SendPartialFileEnd2.Exception", LastErr)
        End Try

    End Function
    ''' <summary>
    ''' Finds the temp file for one DirName and file id. The name is a hash of both, so the same id
    ''' in two directories gets separate temp files and no client path text reaches the file name.
    ''' An upload in progress is found through its "_n" suffix; otherwise a path for an unsuffixed
    ''' "hash.tmp" is returned, and the file is not created here.
    ''' </summary>
    Private Function TempFile(ByVal DirName As String, ByVal WebFileId As WebFileId) As File
        Dim FileName As String = DirName & "." & WebFileId.Id
        Dim Nm As String = NorlaRix.Security.Crypt.Hash.GetHashCode(FileName)
        Dim TempDir As Dir = Me.TempDir(DirName)
        Dim TempFiles As Data.Files = TempDir.Files(Nm & "_*." & "tmp")

        If TempFiles.Count > 0 Then
            Return TempFiles(0)
        End If

        Return New File(TempDir.FileDir & Nm & ".tmp")
    End Function

    ''' <summary>
    ''' Reads the number after the underscore; Val reads the leading digits, so a name like
    ''' hash_4.tmp gives 4. A name without the suffix gives -1, which means no part has been stored.
    ''' </summary>
    Private Function TempFilePart(ByVal File As File) As Integer
        Dim s As String = File.NamePart(1, "_"c)
        If s > "" Then Return CInt(Val(s))
        Return -1
    End Function

    ''' <summary>Get a single partial WebFile
    '''  </summary>
    '''  <param name="PassId">
    '''  </param>
    '''  <param name="DirName">
    '''  </param>
    '''  <param name="WebFileId">points to one file on the server
    '''  </param>
    '''  <param name="Length">buffer length in byte
    '''  </param> 
    '''  <param name="NthPart">n - part of file
    ''' </param>
    <WebMethod(Description:="Get a partial File", CacheDuration:=0)> _
    Public Function GetPartialFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal Length As Integer, ByVal NthPart As Integer) As WebFile
        ' This log comes from NorlaRix.Application, not from the service's LogFile property, and
        ' is used only when compression fails below.
        Dim LogFile As LogFile = NorlaRix.Application.LogFile
        If Not IsAuthenticated(PassId) Then Return Nothing
        Try
            Dim Dir As Dir = SubDir(DirName)
            If Not Dir.Exists Then
                LastErr = "Dir not exsists"
                Log("GetPartialFile2.Exception", LastErr)
                Exit Function
            End If
            ' The file path is built from the client's id and checked against the base directory,
            ' so an id holding ".." cannot reach outside it.
            Dim File As New File(InBaseDir(Dir.FileDir & WebFileId.Id))
            Dim WF As New WebFile(File)

            ' Reads Length bytes of part NthPart; the client picks the chunk size and walks
            ' NthPart upward.
            Dim Buffer As Byte() = File.GetBinary(Length, NthPart)
            If Not IsCompressor() Then
                WF.Content = Buffer
            Else
                Try
                    WF.Content = Compressor.Compress(Buffer)
                    ' The suffix tells the client the chunk is compressed. If compression throws,
                    ' the raw buffer is sent and the id keeps its plain name.
                    WF.Id.Id &= "." & CompressedExt
                Catch ex As Exception
                    WF.Content = Buffer
                    LogFile.Log("Ex11", ex.Message())
                End Try
            End If

            ' Replaces the length the WebFile took from the file with the requested chunk size.
            WF.Id.Length = Length
            ' A read error does not stop the reply. The WebFile is returned with Err set, and the
            ' detail goes to LastErr.
            If File.LastErr > "" Then
                WF.Err = "Error"
                LastErr = "File Error: " & File.LastErr
                Log("GetPartialFile.Exception", LastErr)
            End If
            Return WF
        Catch ex As Exception
            LastErr = "Error: " & ex.Message
            Log("GetPartialFile3.Exception", LastErr)
        End Try
    End Function
    <WebMethod(Description:="Get Sub Directory Names", CacheDuration:=0)> _
    Public Function GetSubDirectoryNames(ByVal PassId As String, ByVal DirName As String) As String()
        If Not IsAuthenticated(PassId) Then Return Nothing
        Return GetSubDirectoryNames(DirName)
    End Function

    ''' <summary>
    ''' Collects the names of the directory's immediate subfolders, growing the array by one per
    ''' entry. A directory without subfolders leaves Names as Nothing instead of an empty array. The
    ''' Short counter overflows past 32767 entries; the Catch turns that into Nothing.
    ''' </summary>
    Private Function GetSubDirectoryNames(ByVal DirName As String) As String()
        Try
            GetSubDirectoryNames = Nothing
            Dim Names As String() = Nothing
            Dim p As Short
            Dim Dir As Dir = SubDir(DirName)
            If Dir IsNot Nothing Then
                For Each SubDir As Dir In Dir.Dirs
                    ReDim Preserve Names(p)
                    Names(p) = SubDir.Name
                    p += 1
                Next
                Return Names
            End If
        Catch ex As Exception
            LastErr = "Err in GetSubDirectoryNames: " & ex.Message
            Log("GetSubDirectoryNames.Exception", LastErr)
        End Try
    End Function
    ''' <summary>
    ''' Returns relative paths: BaseDirName itself first, then each subfolder depth-first, joined
    ''' with "\". For example, "Data" holding A, A\B and Temp gives Data, Data\A and Data\A\B. A
    ''' path outside the base directory throws in SubDir, and the result is Nothing.
    ''' </summary>
    <WebMethod(Description:="Get Directory Tree", CacheDuration:=0)> _
    Public Function GetDirectoryTree(ByVal PassId As String, ByVal BaseDirName As String) As String()
        If Not IsAuthenticated(PassId) Then Return Nothing
        Try
            Dim Dirs As New RelDirs
            Dim BaseDir As Dir = SubDir(BaseDirName)
            If BaseDir IsNot Nothing Then
                Dirs.Add(BaseDirName)
                AddSubDirs(Dirs, BaseDirName, BaseDir)
            End If
            If Dirs.Count <> 0 Then
                Dim Tree(Dirs.Count - 1) As String
                Dim p As Integer
                For p = 0 To Dirs.Count - 1
                    Tree(p) = Dirs.Item(p)
                Next
                Return Tree
            End If
        Catch ex As Exception
            LastErr = "Err in GetDirectoryTree: " & ex.Message
            Log("GetDirectoryTree.Exception", LastErr)
        End Try
    End Function
    Private Sub AddSubDirs(ByVal Dirs As RelDirs, ByVal ParentDirName As String, ByVal Dir As Dir)
        For Each SubDir As Dir In Dir.Dirs
            ' "@SysInfo" is skipped only with that exact case, "temp" in any case. A skipped
            ' folder's children are skipped too, because recursion happens only for folders that
            ' were added.
            If SubDir.Name <> "@SysInfo" AndAlso SubDir.Name.ToLower <> "temp" Then
                Dim DirName As String = ParentDirName & "\" & SubDir.Name
                Dirs.Add(DirName)
                If SubDir.Dirs.Count <> 0 Then AddSubDirs(Dirs, DirName, SubDir)
            End If
        Next
    End Sub
    <WebMethod(Description:="Get all WebFile Ids", CacheDuration:=0)> _
    Public Function GetWebFileIds(ByVal PassId As String, ByVal DirName As String, ByVal Pattern As String) As WebFileId()
        If Not IsAuthenticated(PassId) Then Return Nothing
        Return GetWebFileIds(DirName, Pattern)
    End Function

    ''' <summary>
    ''' Builds an id (name, length, time) for each file matching Pattern. As with the directory
    ''' names, no match gives Nothing, not an empty array.
    ''' </summary>
    Private Function GetWebFileIds(ByVal DirName As String, ByVal Pattern As String) As WebFileId()
        Try
            GetWebFileIds = Nothing
            Dim Ids As WebFileId() = Nothing
            Dim p As Short
            Dim Dir As Dir = SubDir(DirName)
            If Dir IsNot Nothing Then
                For Each File As File In Dir.Files(Pattern)
                    ReDim Preserve Ids(p)
                    Ids(p) = New WebFileId(File)
                    p += 1
                Next
                Return Ids
            End If
        Catch ex As Exception
            LastErr = "Err in GetWebFileIds: " & ex.Message
            Log("GetWebFileIds.Exception", LastErr)
        End Try

    End Function
    ''' <summary>Get a single WebFile
    '''  </summary>
    '''  <param name="PassId">
    '''  </param>
    '''  <param name="DirName">
    '''  </param>
    '''  <param name="WebFileId">points to the WebFile on the server
    ''' </param>
    <WebMethod(Description:="Get a single WebFile", CacheDuration:=0)> _
    Public Function GetWebFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As WebFile
        If Not IsAuthenticated(PassId) Then Return Nothing
        Return GetWebFile(DirName, WebFileId)
    End Function
    Private Function IsCompressor() As Boolean
        ' True when a compressor is registered in application state; that switches the transfer
        ' methods to their compressed paths.
        Return Compressor IsNot Nothing AndAlso TypeOf Compressor Is ICompressor
    End Function
    ''' <summary>
    ''' Returns a whole file in one message. With a compressor registered, the file is compressed
    ''' into the object Compress returns and renamed with the compressed suffix. The WebFile is
    ''' built from that object before it is deleted. A missing directory gives Nothing, with the
    ''' reason in LastErr.
    ''' </summary>
    Private Function GetWebFile(ByVal DirName As String, ByVal WebFileId As WebFileId) As WebFile
        Try

            Dim Dir As Dir = SubDir(DirName)
            If Dir.Exists Then
                Dim File As New File(InBaseDir(Dir.FileDir & WebFileId.Id))
                If IsCompressor() AndAlso File.Exists Then
                    File = Compressor.Compress(File)
                    File.Rename(File.LongName & "." & CompressedExt)
                End If
                Dim WF As New WebFile(File)
                If File.LastErr > "" Then
                    WF.Err = "Error"
                    LastErr = "File Error: " & File.LastErr
                    Log("GetWebFile.Exception", LastErr)
                End If
                ' After the reassignment above, File refers to the object Compress returned, so
                ' this removes that object's file and not the source file.
                If IsCompressor() AndAlso File.Exists Then
                    File.Delete()
                End If
                Return WF
            Else
                LastErr = "Dir does not exist"
                Log("GetWebFile2.Exception", LastErr)
            End If

        Catch ex As Exception
            LastErr = "Error: " & ex.Message
            Log("GetWebFile3.Exception", LastErr)
        End Try
    End Function
    <WebMethod(Description:="Create Server Directory", CacheDuration:=0)> _
    Public Function CreateDir(ByVal PassId As String, ByVal DirName As String) As Boolean
        If Not IsAuthenticated(PassId) Then Return False
        Try
            Dim Dir As Dir = SubDir(DirName)
            ' The path check in SubDir runs before the directory is created, so a name outside the
            ' base directory ends in the Catch and returns False.
            Return Dir.Create()
        Catch ex As Exception
            LastErr = "Error: " & ex.Message
            Log("CreateDir.Exception", LastErr)
        End Try
        Return False
    End Function
    <WebMethod(Description:="Move a File to Backup", CacheDuration:=0)> _
    Public Function MoveToBackup(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As Boolean
        If Not IsAuthenticated(PassId) Then Return False
        Try
            Dim Dir As Dir = SubDir(DirName)
            If Dir.Exists Then
                Dim File As New File(InBaseDir(Dir.FileDir & WebFileId.Id))
                If File.Exists Then
                    Dir = Dir.Dir("Backup")
                    If Dir.Create Then
                        File.Move(Dir)
                    Else
                        LastErr = "Backup-Dir not creatable: " & Dir.LastErr
                        Log("MoveToBackup.Exception", LastErr)
                    End If
                Else
                    LastErr = "File does not exist"
                    Log("MoveToBackup2.Exception", LastErr)
                End If
                Return True
            Else
                LastErr = "Dir does not exist"
                Log("MoveToBackup3.Exception", LastErr)
            End If

        Catch ex As Exception
            LastErr = "Error: " & ex.Message
            Log("MoveToBackup4.Exception", LastErr)
        End Try
    End Function
    <WebMethod(Description:="Check for existing WebFile Ids", CacheDuration:=0)> _
    Public Function MatchFileIds(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds As WebFileId()) As WebFileId()
        If Not IsAuthenticated(PassId) Then Return Nothing
        Try
            Dim MissingFileIds As WebFileId() = Nothing
            If Not WebFileIds Is Nothing Then
                Dim p As Short
                Dim Dir As Dir = BaseDir().Dir(DirName)
                ' The directory is built directly from the base directory, so this check is what
                ' keeps a DirName with ".." inside it.
                InBaseDir(Dir.LongName)
                For Each WebFileId As WebFileId In WebFileIds
                    If Dir.Exists Then
                        Dim File As New File(InBaseDir(Dir.FileDir & WebFileId.Id))
                        If Not IsSameVersion(File, WebFileId) Then
                            ReDim Preserve MissingFileIds(p)
                            ' Overwrites the client's values with the server's, so the client sees
                            ' what is actually stored and not what it asked about.
                            WebFileId.Length = File.Length
                            WebFileId.Time = File.LastTime
                            MissingFileIds(p) = WebFileId
                            p += 1
                        End If
                    Else
                        ReDim Preserve MissingFileIds(p)
                        MissingFileIds(p) = WebFileId
                        p += 1
                    End If
                Next
                Return MissingFileIds
            End If

        Catch ex As Exception
            LastErr = ex.Message()
            Log("MatchFileIds.Exception", LastErr)
        End Try
    End Function
    ''' <summary>Remove missing file on Server
    ''' </summary>
    ''' <param name="PassId">
    ''' </param>
    ''' <param name="DirName">
    ''' </param>
    ''' <param name="WebFileIds">WebFileIds as expected by the caller
    ''' </param>
    ''' <returns>Number of deleted files
    ''' </returns>
    ''' <remarks>provides a pattern for excepted files on the service calling application
    ''' </remarks>
    <WebMethod(Description:="Remove missing file on Server", CacheDuration:=0)> _
    Public Function RemoveMissingFiles(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds As WebFileId()) As Integer
        If Not IsAuthenticated(PassId) Then Return 0
        Try
            If Not WebFileIds Is Nothing Then
                Dim Dir As Dir = BaseDir().Dir(DirName)
                InBaseDir(Dir.LongName)
                For Each File As File In Dir.Files
                    Dim Expect As Boolean = False
                    For Each WFId As WebFileId In WebFileIds
                        ' An id with a Nothing name throws here. The Catch stops the loop and
                        ' returns the count so far.
                        If WFId.Id.Equals(File.Name, StringComparison.CurrentCultureIgnoreCase) Then
                            Expect = True
                        End If
                    Next
                    If Not Expect Then
                        RemoveMissingFiles += 1
                        File.Delete()
                    End If
                Next
            End If
        Catch ex As Exception
            LastErr = ex.Message()
            Log("RemoveMissingFiles.Exception", LastErr)
        End Try
        Return RemoveMissingFiles
    End Function
    ''' <summary>Delete files on Server
    ''' </summary>
    ''' <param name="PassId">
    ''' </param>
    ''' <param name="DirName">
    ''' </param>
    ''' <param name="WebFileIds">WebFileIds as expected by the caller
    ''' </param>
    ''' <returns>true when all files were deleted
    ''' </returns>
    ''' <remarks>deletes the exact filename of the WebzFileIds
    ''' </remarks>
    <WebMethod(Description:="Delete files on Server", CacheDuration:=0)> _
    Public Function DeleteFiles(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds As WebFileId()) As Boolean
        If Not IsAuthenticated(PassId) Then Return False
        Try
            If Not WebFileIds Is Nothing Then
                DeleteFiles = True
                Dim Dir As Dir = BaseDir().Dir(DirName)
                InBaseDir(Dir.LongName)
                For Each WebFileId As WebFileId In WebFileIds
                    Dim File As File = Dir.File(WebFileId.Id)
                    InBaseDir(File.LongName)
                    If Not File.Delete Then DeleteFiles = False
                Next
            End If

        Catch ex As Exception
            LastErr = ex.Message()
            Log("DeleteFiles.Exception", LastErr)
        End Try
        Return DeleteFiles
    End Function
    <WebMethod(Description:="Check for existing WebFile Ids and removes missing local files", CacheDuration:=0)> _
    Public Function MatchFileIdsAndRemove(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds As WebFileId()) As WebFileId()
        If Not IsAuthenticated(PassId) Then Return Nothing
        Try
            RemoveMissingFiles(PassId, DirName, WebFileIds)
            Return MatchFileIds(PassId, DirName, WebFileIds)
        Catch ex As Exception
            LastErr = ex.Message()
            Log("MatchFileIdsAndRemove.Exception", LastErr)
        End Try
    End Function

    ''' <summary>Send a single WebFile
    '''  </summary>
    '''  <param name="PassId">
    '''  </param>
    '''  <param name="DirName">
    '''  </param>
    '''  <param name="WebFile">
    ''' </param>
    '''  <returns> true when File is successful
    '''  </returns>
    <WebMethod(Description:="Send a single WebFile", CacheDuration:=0)> _
    Public Function SendWebFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile) As Boolean
        Try
            If Not IsAuthenticated(PassId) Then Return False
            If WebFile Is Nothing Then Return False
            If WebFile.Id.Id Is Nothing Then Return False
        Catch ex As Exception
            LastErr = "WebFile corrupted: " & ex.Message()
            Log("SendWebFile.Exception", LastErr)
            Return False
        End Try
        Try
            Dim WFId As WebFileId = WebFile.Id
            Dim Dir As Dir = SubDir(DirName)
            If Dir.Create() Then
                Dim file As New File(InBaseDir(Dir.FileDir & WFId.Id))
                ' Clearing the flag first lets an upload overwrite a read-only file of the same
                ' name.
                file.IsReadOnly = False
                file.Binary = WebFile.Content
                ' The client's timestamp is applied only on these two platforms; IsSameVersion
                ' below compares against that time.
                If System.Environment.OSVersion.Platform = PlatformID.Win32NT OrElse System.Environment.OSVersion.Platform = PlatformID.Unix Then
                    file.LastTime = WFId.Time
                End If
                Dim vResult As Boolean
                If WFId.Length > 0 Then
                    vResult = IsSameVersion(file, WFId)
                Else
                    vResult = file.Exists()
                End If
                If vResult Then
                    If IsCompressor() AndAlso file.IsExt(CompressedExt) Then
                        Dim Files As Data.Files = Compressor.Decompress(file)
                        ' If decompression yields nothing, the compressed upload stays and True is
                        ' still returned.
                        If Files.Count <> 0 Then
                            Files.Item(0).Move(Dir)
                            file.Delete()
                        End If
                    End If
                    Return True
                End If
                LastErr = "File Put Err"
                Log("SendWebFile2.Exception", LastErr)
            Else
                ' Reached when the target directory cannot be created; the function then returns
                ' its default, False.
                LastErr = "Target-Dir does exist"
                Log("SendWebFile3.Exception", LastErr)
                Exit Function
            End If

        Catch ex As Exception
            LastErr = "Common Error: " & ex.Message()
            Log("SendWebFile4.Exception", LastErr)
        End Try
    End Function
    ''' <summary>
    ''' The shared version test: a file counts as the same version when Verify accepts the given
    ''' length and time. Uploads, downloads and MatchFileIds all rely on it.
    ''' </summary>
    Public Function IsSameVersion(ByVal File As File, ByVal WebFileId As WebFileId) As Boolean
        Return File.Verify(WebFileId.Length, WebFileId.Time)
    End Function

    ''' <summary>
    ''' A plain list of relative folder paths that GetDirectoryTree fills and then copies into an
    ''' array.
    ''' </summary>
    Private Class RelDirs : Inherits List(Of String)
    End Class

#End Region

    ''' <summary>
    ''' The reply of GetInfo. Only a developer call fills BaseDir, DirExists and DirAccess; Domain
    ''' is always set when the call gets that far.
    ''' </summary>
    <System.Xml.Serialization.XmlType([Namespace]:="http://Update.jalmeto.it")> _
    Public Structure WSInfo
        Public User As String
        Public Domain As String
        Public IsAuthenticated As Boolean
        Public DirExists As Boolean
        Public DirAccess As Boolean
        Public BaseDir As String
        Public URL As String
        ''' <summary>
        ''' Lists the fields one per line for display, leaving out Domain.
        ''' </summary>
        Public Overrides Function ToString() As String
            ToString = ""
            ToString &= "User = " & User & vbNewLine
            ToString &= "IsAuthenticated = " & IsAuthenticated.ToString() & vbNewLine
            ToString &= "BaseDir = " & BaseDir & vbNewLine
            ToString &= "DirExists = " & DirExists.ToString() & vbNewLine
            ToString &= "DirAccess = " & DirAccess.ToString() & vbNewLine
            ToString &= "URL= " & Me.URL
        End Function
    End Structure

End Class

End Namespace
