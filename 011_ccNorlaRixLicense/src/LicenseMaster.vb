Imports System.Management

''' <summary>
''' LicenseMaster wraps a Design.Licenser: it reports the licensing state and forwards component
''' checks and the registration display. It also holds a shared base directory that defaults to the
''' application's bin directory. LicenseEventArgs carries a LicenseMaster and reads its state on
''' demand. LicenseServer is a remotable TCP server object that sends the stored license file to
''' authenticated clients and admits user names up to the license's user count. It also accepts a
''' pushed license file and moves it into place. Its server connection, license file cache, user
''' table and last error are Shared, so every instance works on the same state.
''' </summary>
Public Class LicenseMaster
    Private Licenser As Design.Licenser
    Sub New(ByVal Licenser As Design.Licenser)
        Me.Licenser = Licenser
    End Sub


    Public Sub Quit()
    End Sub

    Public Function IsActive() As Boolean
        ' Any state other than Ended counts as active, including Registered and Licensed.
        Return Not Licenser.LicensingState = Server.LicensingStates.Ended
    End Function

    Public Function IsActive(ByVal ComponentId As String) As Boolean
        Return Licenser.IsActive(ComponentId)
    End Function

    Public ReadOnly Property LicensingState() As Server.LicensingStates
        Get
            Return Licenser.LicensingState
        End Get
    End Property

    Public ReadOnly Property IsRegistered() As Boolean
        Get
            Return Licenser.LicensingState = Server.LicensingStates.Registered
        End Get
    End Property

    Public ReadOnly Property IsLicensed() As Boolean
        Get
            Return Licenser.LicensingState = Server.LicensingStates.Licensed
        End Get
    End Property

    Public Function ShortCutText() As String
        Return Licenser.ShortCutText
    End Function

    Public Sub ShowRegistration()
        Licenser.ShowRegistrationInfo()
    End Sub


#Region "Intern"

    Private Shared mBaseDir As Data.Dir
    Public Shared Property BaseDir() As Data.Dir
        Get
            ' Resolved from the application's BinDir on first read unless a value was set earlier.
            ' Setting Nothing makes the next read resolve it again.
            If mBaseDir Is Nothing Then
                mBaseDir = cc.NorlaRix.Application.BinDir
            End If
            Return mBaseDir
        End Get
        Set(ByVal value As Data.Dir)
            mBaseDir = value
        End Set
    End Property

#End Region

End Class

Public Class LicenseEventArgs
    Inherits EventArgs

    Private mLicenseMaster As LicenseMaster
    Public Sub New(ByVal LicenseMaster As LicenseMaster)
        mLicenseMaster = LicenseMaster
    End Sub

    Public ReadOnly Property LicenseMaster() As LicenseMaster
        Get
            Return mLicenseMaster
        End Get
    End Property

    Public ReadOnly Property LicensingState() As License.Server.LicensingStates
        Get
            Return mLicenseMaster.LicensingState
        End Get
    End Property
End Class

<Serializable()> _
Public NotInheritable Class LicenseServer
    Inherits MarshalByRefObject
    Implements Remoting.TCP.ITcpServer

#Region "Exchange-Strukturen"
    <Serializable()> _
    Public Structure ServerLicenseVersion
        Public Done As Boolean
        Public NoLicense As Boolean
        Public Id As String
        Public [Date] As Date
    End Structure

    <Serializable()> _
    Public Enum LicenseTransportResult
        MissingLicense
        Done
        UsersExceed
        [Error]
    End Enum

    <Serializable()> _
    Public Structure LicenseTransport
        Public Result As LicenseTransportResult
        Public Domain As String
        Public AppId As String
        Public License() As Byte
    End Structure
#End Region

#Region "Intern"

#Region "Server"

    ''' <summary>
    ''' Every new instance sets the license keys of both closed Licenser(Of T) types. Those keys are
    ''' shared per type argument.
    ''' </summary>
    Public Sub New()
        Licenser(Of Data.Licenser).LicenseKey = "<DATA-LICENSE-KEY>"
        Licenser(Of License.Licenser).LicenseKey = "<LICENSE-KEY>"
    End Sub

    Public Function Hallo(ByVal Text As String) As String
        Return "Received: " & Text & ControlChars.CrLf _
            & "My file is: " & CType(FileData.File, Data.FileId).LongName
    End Function

    Private Shared User As Server.UserData
    Private Shared mFileData As Server.LicensingFileData
    Private Shared Function FileData() As Server.LicensingFileData
        ' The cache is refilled from Server.LicensingData whenever its AppId is empty. After a
        ' successful move, the SharedLicense setter replaces the cache with a new instance.
        If mFileData.AppId = "" Then
            mFileData = Server.LicensingData
        End If
        Return mFileData
    End Function
    Private Shared mServer As License.Server
    Private Shared Function Server() As License.Server
        ' Created once per process with a fixed user and logged in with the app id from GetAppId,
        ' not with the one later passed to SetAppId.
        If mServer Is Nothing Then
            User = New Server.UserData
            User.UserId = "TCP-Server"
            User.Password = "<SERVER-PASSWORD>"
            mServer = New Server
            mServer.ServerLogin(User, GetAppId)
        End If
        Return mServer
    End Function

    Private mAppId As String
    Private ReadOnly Property AppId() As String
        Get
            If mAppId = "" Then
                mAppId = GetAppId()
            End If
            Return mAppId
        End Get
    End Property

    Private Domain As String
    Public Sub SetAppId(ByVal Domain As String, ByVal AppId As String) Implements Remoting.TCP.ITcpServer.SetAppId
        Me.Domain = Domain
        mAppId = AppId
        ' The server object is Shared, so this app id change affects every instance.
        Server.SetAppId(Domain, AppId)
    End Sub

    Private Shared Function GetAppId() As String
        Dim d As Data.Dir = LicenseMaster.BaseDir
        ' Uses the first file in BaseDir that matches *.License.Serviced. If there is none, the
        ' app id is empty.
        Dim f As Data.Files = d.Files("*.License.Serviced")
        If f.Count = 0 Then
            Return String.Empty
        End If
        Return f(0).NamePart(0, "."c)
    End Function

    Default Public ReadOnly Property HasSharedLicense(ByVal Pass As Server.ServerPassData) As Boolean
        Get
            ' Only network or server license types count as shared. An unauthenticated pass gets
            ' False, the Boolean default, because that branch returns nothing.
            If Pass.IsAuthenticated Then
                Return FileData.License.LicenseType = License.Server.LicenseTypes.NetzworkLicenses _
                    Or FileData.License.LicenseType = License.Server.LicenseTypes.ServerLicenses
            Else
            End If
        End Get
    End Property

    Public Property SharedLicense(ByVal Pass As Server.ServerPassData) As LicenseTransport
        Get
            ' Without a shared license nothing is returned, so the caller gets a default
            ' LicenseTransport. Its Result is MissingLicense, the first enum member, and its other
            ' fields are empty.
            If HasSharedLicense(Pass) Then
                Dim Result As New LicenseTransport
                Result.Domain = Me.Domain
                Result.AppId = Me.AppId
                ' The license bytes are sent only when LogOnUser admits the user. Otherwise Domain
                ' and AppId are still filled in but License stays empty.
                If LogOnUser(Pass) Then
                    Result.Result = LicenseTransportResult.Done
                    Result.License = FileData.File.Binary
                Else
                    Result.Result = LicenseTransportResult.UsersExceed
                End If
                Return Result
            End If
        End Get
        Set(ByVal Value As LicenseTransport)
            If Pass.IsAuthenticated Then
                Try
                    ' The pushed bytes go to a temp file first. The server's app id is then
                    ' switched to the sender's values so that GetLongNameOf returns their target
                    ' path.
                    Dim File As Data.File = Data.File.TempFile
                    File.Binary = Value.License
                    Server.SetAppId(Value.Domain, Value.AppId)
                    Dim LongName As String = Server.GetLongNameOf("License")
                    ' On a successful move the cached file data is reset so the new license is
                    ' picked up. Otherwise the temp file is deleted unless it already is the
                    ' target.
                    Select Case File.Move(LongName).Done
                        Case True
                            mFileData = New Server.LicensingFileData
                        Case Else
                            If LongName <> CType(File, Data.FileId).LongName Then
                                File.Delete()
                            End If
                    End Select
                Catch Ex As Exception
                    ' The exception is stored in the shared LastEx instead of being passed to the
                    ' remote caller.
                    mLastEx = Ex
                End Try
            End If
        End Set
    End Property

    Public Shared ReadOnly Property LastEx() As Exception
        Get
            Return mLastEx
        End Get
    End Property

    Private Shared mLastEx As Exception

#End Region

#Region "Access-Control"

    Public ReadOnly Property LicenseVersion(ByVal Pass As Server.ServerPassData) As ServerLicenseVersion
        Get
            Dim Result As New ServerLicenseVersion
            Result.Done = True
            If HasSharedLicense(Pass) Then
                Result.Id = FileData.Id
                ' MinValue means no change date is recorded, so the file date is reported instead.
                ' Done is set in both branches; NoLicense marks the case without a shared license.
                If FileData.ChangeDate.Equals(Date.MinValue) Then
                    Result.Date = FileData.Date
                Else
                    Result.Date = FileData.ChangeDate
                End If
                Return Result
            Else
                Result.NoLicense = True
                Return Result
            End If
        End Get
    End Property

    Private Shared mUsers As Hashtable
    ''' <summary>
    ''' Shared map from user name to password, created on first use. In this class, entries are only
    ''' ever added.
    ''' </summary>
    Public Shared Function Users() As Hashtable
        If mUsers Is Nothing Then
            mUsers = New Hashtable
        End If
        Return mUsers
    End Function

    Private Function LogOnUser(ByVal Pass As Server.ServerPassData) As Boolean
        ' A name already stored with the same password is admitted again without taking another
        ' slot.
        If Users(Pass.UserName) = Pass.Password Then
            Return True
        End If
        ' A new name is stored while the table holds at most NumberOfLicenses entries. Otherwise
        ' the function ends without a Return and yields False.
        If Users.Count <= FileData.License.NumberOfLicenses Then
            Users(Pass.UserName) = Pass.Password
            Return True
        Else
        End If

    End Function

#End Region

#Region "Remoting.TCP.ITcpServer"

    Private mIsConnected As Boolean
    Public Property IsConnected() As Boolean Implements Remoting.TCP.ITcpServer.IsConnected
        Get
            Return mIsConnected
        End Get
        Set(ByVal value As Boolean)
            mIsConnected = value
        End Set
    End Property

    Private mIsLogging As Boolean
    Public Property IsLogging() As Boolean Implements Remoting.TCP.ITcpServer.IsLogging
        Get
            Return mIsLogging
        End Get
        Set(ByVal value As Boolean)
            mIsLogging = value
        End Set
    End Property

#End Region

#End Region

End Class
