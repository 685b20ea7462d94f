Imports System.Web.Services.Protocols
Imports cc.NorlaRix.Remoting.Web
Imports cc.NorlaRix.Remoting.Update
Imports U = cc.NorlaRix.Remoting.JALMETO.Update
Imports Client = cc.NorlaRix.Remoting.Web.WebClient(Of cc.NorlaRix.Remoting.JALMETO.Update.WebFileId, cc.NorlaRix.Remoting.JALMETO.Update.WebFile)

''' <summary>
''' 012's web service (WebService.asmx on tools/servers.sh's host, 127.0.0.1:8012, the URL of 012's
''' settings) through its update proxy and WebClient. The user accounts file of the test's AppId
''' (AppId.LicUsers, an encrypted DataBox of the core) is written into the service's data folder.
''' The service keeps one data folder at a time: the tests of check.sh runs at the same time take turns.
''' </summary>
Public Class Web012Tests
    Implements IDisposable

    Const AppId As String = "NrxWeb012"
    ''' <summary>The service's folder of AppId.</summary>
    Private ReadOnly Root As String
    ''' <summary>This test's server folder.</summary>
    Private ReadOnly Area As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly Turn As FileStream

    ''' <summary>
    ''' The calls of the service that the update proxy lacks (a proxy with them is not in the code base).
    ''' </summary>
    <System.Web.Services.WebServiceBinding(Name:="NorlaRix.JALMETO.UpdateSoap", [Namespace]:="http://Update.example")>
    Public Class ExchangeProxy : Inherits U.NorlaRixJALMETOUpdate
        <SoapDocumentMethod("http://Update.example/DeleteFiles", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example")>
        Public Function DeleteFiles(PassId As String, DirName As String, WebFileIds As U.WebFileId()) As Boolean
            Return CBool(Invoke("DeleteFiles", New Object() {PassId, DirName, WebFileIds})(0))
        End Function
        <SoapDocumentMethod("http://Update.example/MatchFileIdsAndRemove", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example")>
        Public Function MatchFileIdsAndRemove(PassId As String, DirName As String, WebFileIds As U.WebFileId()) As U.WebFileId()
            Return CType(Invoke("MatchFileIdsAndRemove", New Object() {PassId, DirName, WebFileIds})(0), U.WebFileId())
        End Function
        <SoapDocumentMethod("http://Update.example/GetAppState", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example")>
        Public Function GetAppState(Password As String) As String
            Return CStr(Invoke("GetAppState", New Object() {Password})(0))
        End Function
    End Class

    Public Sub New()
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim State = If(Environment.GetEnvironmentVariable("NORLARIX_SERVERS"), Path.Combine(If(Environment.GetEnvironmentVariable("TMPDIR"), "/tmp"), "norlarix-servers"))
        Root = Path.Combine(State, "web", "root", AppId)
        Directory.CreateDirectory(Root)
        Dim TurnFile = Path.Combine(State, "web", "tests.turn")
        Dim Limit = Now.AddMinutes(5)
        Do Until Turn IsNot Nothing
            Try
                Turn = New FileStream(TurnFile, FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose)
            Catch ex As IOException When Now < Limit
                If IO.File.GetLastWriteTime(TurnFile) < Now.AddMinutes(-5) Then IO.File.Delete(TurnFile)
                Threading.Thread.Sleep(200)
            End Try
        Loop
        Dim UsersFile = Path.Combine(Root, AppId & ".LicUsers")
        If Not IO.File.Exists(UsersFile) Then
            ' Once: the service's key and its placeholder salt.
            Dim Crypter As New cc.NorlaRix.Security.Crypt(New cc.NorlaRix.Security.Crypt.CrypterKey("NorlaRix.License", AppId & "YOUR-CRYPTER-KEY-SALT"))
            Dim Box As New cc.NorlaRix.Data.DataBox("LicensingUsers", UsersFile, Crypter)
            Box.Value("AppId") = AppId
            For Each Account In {({"tom", "secret", "Developer"}), ({"anon", "-", "Anonymus"})}
                Dim User = Box.Box("Users").NewBox("User")
                User.Value("UserId") = Account(0)
                User.Value("Password") = Account(1)
                User.Value("Account") = Account(2)
            Next
            Box.SaveToFile()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Turn.Dispose()
    End Sub

    Private Shared Function Login(WS As U.NorlaRixJALMETOUpdate) As Client
        Dim C As New Client(WS.Url, AppId, "tom", "secret")
        Assert.True(C.Authenticate(WS))
        Return C
    End Function

    Private Shared Function NewFile(Folder As String, Name As String, Length As Integer) As cc.NorlaRix.Data.File
        Dim Bytes(Length - 1) As Byte
        Call New Random(Length).NextBytes(Bytes)
        Directory.CreateDirectory(Folder)
        IO.File.WriteAllBytes(Path.Combine(Folder, Name), Bytes)
        Return New cc.NorlaRix.Data.File(Path.Combine(Folder, Name))
    End Function

    Private Shared Function Names(Ids As U.WebFileId()) As String()
        Return Ids.Select(Function(I) I.Id).OrderBy(Function(N) N).ToArray
    End Function

    <Fact>
    Sub Authentication_SaltedLoginAccountStateLogOffAndWrongPassword()
        Dim WS As New ExchangeProxy
        Dim C As New Client(WS.Url, AppId, "tom", "secret")
        Dim Steps As New List(Of String)
        AddHandler C.Authentication, Sub(s, e) Steps.Add(e.Text)
        Assert.True(C.Authenticate(WS))
        Assert.Equal({"Asking Server", "Server asked, successful", "Authenticating", "Authentication , successful"}, Steps)
        Assert.True(WS.IsAuthenticated(C.PassId))
        Assert.Equal("Developer", WS.GetUserAccount(AppId, "tom", "secret"))
        Assert.StartsWith("Password=x invalid: ", WS.GetAppState("x"))
        ' Each login hashes the user with a new salt of the service.
        Dim First = C.PassId
        Assert.True(C.Authenticate(WS))
        Assert.NotEqual(First, C.PassId)
        C.LogOff()
        Assert.False(WS.IsAuthenticated(C.PassId))
        Assert.Null(C.GetContent(Area, "*.*"))

        Dim Wrong As New Client(WS.Url, AppId, "tom", "wrong")
        Assert.False(Wrong.Authenticate(WS))
        Assert.Equal(Client.ErrStates.AuthenticationErr, Wrong.State.ErrState)
        Assert.Equal("", WS.GetUserAccount(AppId, "tom", "wrong"))
    End Sub

    <Fact>
    Sub Authentication_WithoutPasswordOnlyForAnAnonymusAccount()
        Dim WS As New ExchangeProxy
        Assert.True(New Client(WS.Url, AppId, "anon").Authenticate(WS))
        Assert.False(New Client(WS.Url, AppId, "tom").Authenticate(WS))
    End Sub

    <Fact>
    Sub Files_SentInPartsFetchedBackAndFoldersKept()
        Dim WS As New ExchangeProxy
        Dim C = Login(WS)
        Dim Local = NewTempDir("web012")
        Dim Parts As New List(Of Integer)
        AddHandler C.AfterProgressInfo, Sub(s, e) Parts.Add(e.PartialFilePart)
        Assert.True(C.SendFile(Area, NewFile(Local, "small.txt", 1000)))
        Assert.Empty(Parts)
        Assert.True(C.SendFile(Area, NewFile(Local, "big.bin", 600 * 1024)))
        Assert.Equal({0, 1, 2}, Parts)

        Dim Ids = C.GetContent(Area, "*.*")
        Assert.Equal({"big.bin", "small.txt"}, Names(Ids))
        Dim Back = NewTempDir("web012back")
        For Each Id In Ids
            Assert.NotNull(C.GetFile(Area, Id, New cc.NorlaRix.Data.Dir(Back)))
            Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Local, Id.Id)), IO.File.ReadAllBytes(Path.Combine(Back, Id.Id)))
        Next

        Assert.True(C.CreateServerDir(Area & "\Sub\Deep"))
        Assert.True(C.SendFile(Area & "\Sub", NewFile(Local, "sub.txt", 10)))
        Assert.Equal({"Sub"}, C.GetSubDirectoryNames(Area))
        Assert.Equal({Area, Area & "\Sub", Area & "\Sub\Deep"}, C.GetDirectoryTree(Area))
        Assert.True(C.CleanDirContent(Area & "\Sub"))
        Assert.Null(C.GetContent(Area & "\Sub", "*.*"))

        Dim Small = Ids.Single(Function(I) I.Id = "small.txt")
        Assert.True(WS.MoveToBackup(C.PassId, Area, Small))
        Assert.True(IO.File.Exists(Path.Combine(Root, Area, "Backup", "small.txt")))
        Assert.True(WS.DeleteFiles(C.PassId, Area, Ids.Where(Function(I) I.Id = "big.bin").ToArray))
        Assert.Null(C.GetContent(Area, "*.*"))
    End Sub

    <Fact>
    Sub SyncDir_UpAndDownWithSubFoldersNewerOnlyAndRemovingWhatIsGone()
        Dim WS As New ExchangeProxy
        Dim C = Login(WS)
        Dim Up = NewTempDir("web012up")
        NewFile(Up, "a.txt", 100)
        NewFile(Path.Combine(Up, "Sub"), "b.txt", 200)
        Assert.True(C.SyncDir(Area, New cc.NorlaRix.Data.Dir(Up), False, True, False, False))

        Dim Down = NewTempDir("web012down")
        Assert.True(C.SyncDir(Area, New cc.NorlaRix.Data.Dir(Down), True, True, False, False))
        For Each Name In {"a.txt", Path.Combine("Sub", "b.txt")}
            Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Up, Name)), IO.File.ReadAllBytes(Path.Combine(Down, Name)))
        Next

        ' Newer only: the older local a.txt is replaced, the newer local b.txt stays.
        Dim A = Path.Combine(Down, "a.txt"), B = Path.Combine(Down, "Sub", "b.txt")
        IO.File.WriteAllText(A, "older") : IO.File.SetLastWriteTime(A, Now.AddHours(-1))
        IO.File.WriteAllText(B, "newer") : IO.File.SetLastWriteTime(B, Now.AddHours(1))
        Assert.True(C.SyncDir(Area, New cc.NorlaRix.Data.Dir(Down), True, True, False, True))
        Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Up, "a.txt")), IO.File.ReadAllBytes(A))
        Assert.Equal("newer", IO.File.ReadAllText(B))

        ' A file gone from the local folder goes on the server too.
        IO.File.Delete(Path.Combine(Up, "a.txt"))
        NewFile(Up, "c.txt", 300)
        C.IsDeleteOnServerWhenSync = True
        Assert.True(C.SyncDir(Area, New cc.NorlaRix.Data.Dir(Up), False))
        Assert.Equal({"c.txt"}, Names(C.GetContent(Area, "*.*")))

        ' Fetching with cleaning: a file fetched in parts that can't be put in place (a folder of its
        ' name stands there) keeps the server's files.
        NewFile(Up, "d.txt", 3000)
        Assert.True(C.SyncDir(Area, New cc.NorlaRix.Data.Dir(Up), False))
        C.PartialFileKBLen = 1
        Dim Blocked = NewTempDir("web012blocked")
        Directory.CreateDirectory(Path.Combine(Blocked, "d.txt"))
        C.SyncDir(Area, New cc.NorlaRix.Data.Dir(Blocked), True, False, True, False)
        Assert.Equal({"c.txt", "d.txt"}, Names(C.GetContent(Area, "*.*")))
    End Sub

    ''' <summary>Puts files of the given lengths into the service's update folder (BinService).</summary>
    Private Function Publish(ParamArray Lengths As Integer()) As String
        Dim C = Login(New ExchangeProxy)
        Dim Local = NewTempDir("web012pub")
        C.CreateServerDir("BinService")
        Assert.True(C.CleanDirContent("BinService"))
        For I = 0 To Lengths.Length - 1
            Assert.True(C.SendFile("BinService", NewFile(Local, Area & "-" & I & ".dll", Lengths(I))))
        Next
        Return Local
    End Function

    Private Shared Function NewMaster(UpdateDir As String) As UpdateMaster
        Return New UpdateMaster(AppId, "anon") With {.IsAskBeforeDownload = False, .UpdateDir = New cc.NorlaRix.Data.Dir(UpdateDir)}
    End Function

    Private Shared Function DownloadState(UpdateDir As String) As String
        Dim Info = Path.Combine(UpdateDir, "Update Info.Xml")
        If Not IO.File.Exists(Info) Then Return ""
        Return New cc.NorlaRix.Data.DataBox("Update", Info).Value("DownloadState")
    End Function

    Private Shared Function Loaded(UpdateDir As String) As String()
        Return Directory.GetFiles(UpdateDir, "*.dll").Select(Function(F) Path.GetFileName(F)).OrderBy(Function(N) N).ToArray
    End Function

    <Fact>
    Sub Update_EditorButtonLoadsTheUpdateIntoTheUpdateFolder()
        Dim Published = Publish(1000, 300 * 1024)
        Dim UpdateDir = NewTempDir("web012update")
        Dim Master = NewMaster(UpdateDir)
        Dim Found As New List(Of Boolean)
        AddHandler Master.Events.AfterLookForUpdate, Sub(s, e) Found.Add(e.HasUpdate)
        Using F As New Form, Editor As New UpdateEditor
            F.Controls.Add(Editor)
            Editor.Fill(Master)
            F.Show()
            Assert.Empty(AnswerDialogs(Sub() Editor.bUpdate.PerformClick()))
            Assert.True(Editor.HasDownloaded)
        End Using
        Assert.Equal({True}, Found)
        Assert.Equal({Area & "-0.dll", Area & "-1.dll"}, Loaded(UpdateDir))
        For Each Name In Loaded(UpdateDir)
            Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Published, Name)), IO.File.ReadAllBytes(Path.Combine(UpdateDir, Name)))
        Next
        Assert.Equal("Complete", DownloadState(UpdateDir))
        Assert.False(Master.Web.HasUpdate())
        Assert.True(Master.Web.WasConnected)
    End Sub

    <Fact>
    Sub Update_BreakStopsTheDownloadAfterTheCurrentFile()
        Publish(100, 200, 300)
        Dim UpdateDir = NewTempDir("web012break")
        Dim Master = NewMaster(UpdateDir)
        Using F As New Form, Editor As New UpdateEditor
            F.Controls.Add(Editor)
            Editor.Fill(Master)
            F.Show()
            AddHandler Master.Web.WebService.AfterFileTransfer, Sub(s, e) Editor.bBreak.PerformClick()
            AnswerDialogs(Sub() Editor.bUpdate.PerformClick())
            Assert.False(Editor.HasDownloaded)
        End Using
        Assert.Single(Loaded(UpdateDir))
        Assert.Equal("Downloading", DownloadState(UpdateDir))
        Assert.True(Master.Web.HasUpdate())
    End Sub

    <Fact>
    Sub Update_AutomaticUpdateLoadsInTheBackground()
        Publish(500, 600)
        Dim UpdateDir = NewTempDir("web012auto")
        Dim Master = NewMaster(UpdateDir)
        Master.EnableBackgroundUpdate = True
        Using F As New Form, Editor As New UpdateEditor
            F.Controls.Add(Editor)
            Editor.Fill(Master)
            F.Show()
            Editor.CheckBox1.Checked = True
            Assert.False(Editor.bUpdate.Enabled)
        End Using
        Assert.True(Master.Web.AutomaticUpdate)
        Assert.True(Remoting012TcpTests.WaitUntil(Function() DownloadState(UpdateDir) = "Complete", 60))
        Assert.Equal({Area & "-0.dll", Area & "-1.dll"}, Loaded(UpdateDir))
    End Sub

End Class
