Imports System.IO.Compression
Imports cc.NorlaRix.Backup
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Scheduler

''' <summary>
''' 008, the backup engine: a backup task of the scheduler (BackupMaster.Fill with the task's box) on
''' folders and settings the test makes, behind the licence checks (see LicensedScheduler).
''' </summary>
Public Class Backup008Tests

    Private ReadOnly Root As String = NewTempDir("backup008")
    Private ReadOnly Source As String = Path.Combine(Root, "source")
    Private ReadOnly Master As SchedulingMaster = LicensedScheduler(Root)

    Public Sub New()
        ' The files of a source folder: texts, an excluded extension, a big file, an old one, a
        ' sub-folder and a folder excluded by name
        Write("a.txt", "alpha")
        Write("b.doc", "beta")
        Write("c.tmp", "temp")
        Write("big.txt", New String("x"c, 3000))
        Write("old.txt", "old")
        IO.File.SetLastWriteTime(Path.Combine(Source, "old.txt"), Now.AddDays(-30))
        Write(Path.Combine("sub", "d.txt"), "delta")
        Write(Path.Combine("cache", "e.txt"), "epsilon")
    End Sub

    Private Sub Write(Name As String, Content As String)
        Dim FileName = Path.Combine(Source, Name)
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        IO.File.WriteAllText(FileName, Content)
    End Sub

    ''' <summary>A backup task's box with one folder of BackupDirs, as the task editor writes it.</summary>
    Private Function TaskBox(Destination As String, Zip As Boolean) As DataBox
        Dim Box As New DataBox("Task")
        Box.IntegerValue("Type") = TaskTypes.Backup
        Box.Value("Text") = "Backup"
        Box.Value("Description") = "Backup of the source"
        Dim Dir = Box.Box("BackupDirs").Box("Dir1")
        Dir.Value("SourceDir") = Source
        Dir.Value("DestinationDir") = Destination
        Dir.BooleanValue("IncludeSubDirs") = True
        Dir.BooleanValue("ZipFiles") = Zip
        Dir.BooleanValue("CopyToDir") = True
        Dir.BooleanValue("LogBackup") = True
        Dir.Value("FilePattern") = "*.*"
        Dir.Value("ExcludeExts") = "tmp"
        Dir.IntegerValue("MaxFileSizeKB") = 2
        Dir.IntegerValue("FromDays") = 7
        Dir.Value("ExcludeDirNames") = "cache"
        Return Box
    End Function

    Private Shared Function Entries(ZipName As String) As String()
        Using Archive = New ZipArchive(IO.File.OpenRead(ZipName))
            Return Archive.Entries.Where(Function(E) E.Length > 0).Select(Function(E) E.Name).OrderBy(Function(N) N).ToArray
        End Using
    End Function

    <Fact>
    Sub ZipBackup_FilteredFolderZippedIntoTheDatedDestination()
        Dim Box = TaskBox(Path.Combine(Root, "dest", "[year]"), True)
        Dim Dir = Box.Box("BackupDirs").Box("Dir1")
        Dir.Value("FileId") = "SW"
        Dir.Value("DatePartOfFile") = "month"
        Dir.BooleanValue("IncludeZipDirs") = True

        Assert.True(Master.BackupMaster.Fill(Master.LicensingMaster.Licenser, Box, "Job1"))

        Dim Name = "Backup.SW." & Now.ToString("MMMM") & "_" & Now.Year & ".Zip"
        Dim ZipName = Path.Combine(Root, "dest", Now.Year.ToString, Name)
        Assert.True(IO.File.Exists(ZipName), ZipName)
        Assert.Equal({"a.txt", "b.doc", "d.txt"}, Entries(ZipName))
        Dim Log = IO.File.ReadAllText(cc.NorlaRix.Application.Directories.ExecutingDirectory.FileDir & "NorlaRix.Backup.Log")
        Assert.Contains("Job1  Source Directory", Log)
        Assert.Contains("Excluded FileSize", Log)
        ' A folder whose destination can't be made fails without sending the archive before it again.
        Assert.False(Master.BackupMaster.Fill(Master.LicensingMaster.Licenser, TaskBox(Path.Combine(Source, "a.txt", "dest"), True), "Job1"))
    End Sub

    <Fact>
    Sub ZipBackup_EncryptedContentInAPasswordArchive_Restored()
        Dim Box = TaskBox(Path.Combine(Root, "dest"), True)
        Dim Dir = Box.Box("BackupDirs").Box("Dir1")
        Dir.Value("DatePartOfFile") = "date"
        ' The editor stores both secrets encrypted with the backup's key
        Dir.CryptedValue("ZipPW", "CONFIG_CRYPT_KEY") = "zip-secret"
        Dir.BooleanValue("EncryptFiles") = True
        Dir.BooleanValue("EncryptContent") = True
        Dir.CryptedValue("CryptKey", "CONFIG_CRYPT_KEY") = "content-secret"

        Assert.True(Master.BackupMaster.Fill(Master.LicensingMaster.Licenser, Box, "Job2"))

        Dim ZipName = Path.Combine(Root, "dest", "Backup." & Now.ToString("yyyy.MM.dd") & ".Zip")
        Assert.Equal({"a.txt.Cry", "b.doc.Cry", "d.txt.Cry"}, Entries(ZipName))
        ' The first entry's header: bit 0 of its flags marks an encrypted entry
        Assert.Equal(1, IO.File.ReadAllBytes(ZipName)(6) And 1)
        Dim Restore As New cc.NorlaRix.Data.ZipFile(ZipName) With {.Password = "zip-secret", .CryptKey = "content-secret"}
        Dim Restored = Restore.File("a.txt.Cry", Path.Combine(Root, "restored"))
        Assert.Equal("alpha", IO.File.ReadAllText(Restored.LongName))
    End Sub

    <Fact>
    Sub DirectBackup_CopiesTheFilteredFilesOnce_IntoTheDatedFolder()
        Dim Box = TaskBox(Path.Combine(Root, "dest", "[date]"), False)
        ' An exclude list as a text box leaves it, ending with a line break
        Box.Box("BackupDirs").Box("Dir1").Value("ExcludeDirs") = "unused" & vbCrLf
        Dim Copied As New List(Of String)
        AddHandler Master.BackupMaster.FileAdded, Sub(s, e) Copied.Add(CType(e.File, DataPath).Name)

        Assert.True(Master.BackupMaster.Fill(Master.LicensingMaster.Licenser, Box, "Job3"))

        Dim Target = Path.Combine(Root, "dest", Now.ToString("yyyy.MM.dd"))
        Assert.Equal({"a.txt", "b.doc", "d.txt"}, Copied.OrderBy(Function(N) N))
        Assert.Equal({"a.txt", "b.doc"}, Directory.GetFiles(Target).Select(Function(F) Path.GetFileName(F)).OrderBy(Function(N) N))
        Assert.Equal("delta", IO.File.ReadAllText(Path.Combine(Target, "sub", "d.txt")))
        Assert.False(Directory.Exists(Path.Combine(Target, "cache")))
        ' A second run copies only what changed
        Copied.Clear()
        Write("a.txt", "alpha 2")
        Assert.True(Master.BackupMaster.Fill(Master.LicensingMaster.Licenser, Box, "Job3"))
        Assert.Equal({"a.txt"}, Copied)
        Assert.Equal("alpha 2", IO.File.ReadAllText(Path.Combine(Target, "a.txt")))
    End Sub

    <Fact>
    Sub WebBackup_CopiedToTheWebService_RestoredFromItsListing()
        ' The backup's web service (stubs/BackupService on tools/servers.sh's host): the fixed AppId and
        ' user of BackupMaster's upload, an anonymous account in the service's accounts file
        Const AppId As String = "BackupFiles", Url As String = "http://127.0.0.1:8012/NorlaRix.JALMETO.Backup.asmx"
        Dim State = If(Environment.GetEnvironmentVariable("NORLARIX_SERVERS"), Path.Combine(If(Environment.GetEnvironmentVariable("TMPDIR"), "/tmp"), "norlarix-servers"))
        Dim ServiceRoot = Path.Combine(State, "web", "root", AppId)
        Directory.CreateDirectory(ServiceRoot)
        ' The service keeps one AppId's data at a time: its tests take turns (as 012's)
        Using Turn = TakeTurn(Path.Combine(State, "web", "tests.turn"))
            Dim Crypter As New cc.NorlaRix.Security.Crypt(New cc.NorlaRix.Security.Crypt.CrypterKey("NorlaRix.License", AppId & "YOUR-CRYPTER-KEY-SALT"))
            Dim Users As New DataBox("LicensingUsers", Path.Combine(ServiceRoot, AppId & ".LicUsers"), Crypter)
            If Users.Value("AppId") <> AppId Then
                Users.Value("AppId") = AppId
                Dim User = Users.Box("Users").NewBox("User")
                User.Value("UserId") = "USER_ID"
                User.Value("Password") = "-"
                User.Value("Account") = "Anonymus"
                Users.SaveToFile()
            End If

            ' A backup with encrypted content in a password archive, copied to the web and into the destination
            Dim Box = TaskBox(Path.Combine(Root, "dest"), True)
            Dim Dir = Box.Box("BackupDirs").Box("Dir1")
            Dim FileId = "W" & Guid.NewGuid.ToString("N").Substring(0, 6)
            Dir.Value("FileId") = FileId
            Dir.Value("DatePartOfFile") = "date"
            Dir.CryptedValue("ZipPW", "CONFIG_CRYPT_KEY") = "zip-secret"
            Dir.BooleanValue("EncryptFiles") = True
            Dir.BooleanValue("EncryptContent") = True
            Dir.CryptedValue("CryptKey", "CONFIG_CRYPT_KEY") = "content-secret"
            Dir.BooleanValue("CopyToWeb") = True
            Dir.Value("WebService") = Url
            Assert.True(Master.BackupMaster.Fill(Master.LicensingMaster.Licenser, Box, "Job4"))
            Dim Name = "Backup." & FileId & "." & Now.ToString("yyyy.MM.dd") & ".Zip"
            Assert.True(IO.File.Exists(Path.Combine(Root, "dest", Name)))
            Assert.True(IO.File.Exists(Path.Combine(ServiceRoot, "TestKunde", Name)))

            ' The restore: the listing of the firm's folder, one backup fetched and its content decrypted
            Dim Restore As New BackupMaster("zip-secret", "content-secret", True)
            Assert.True(Restore.OpenWeb(AppId, Url, "TestKunde", "USER_ID"))
            Dim Listed = Restore.GetWebListing.Single(Function(Id) Id.Id = Name)
            Dim Restored = Restore.GetWebFile(Listed, New Dir(Path.Combine(Root, "restored")))
            Restore.CloseWeb()
            Assert.True(IO.File.Exists(Path.Combine(Root, "restored", Name)))
            Assert.Equal({"a.txt", "b.doc", "d.txt"}, Restored.FileNames.OrderBy(Function(N) N))
            Assert.Equal("delta", IO.File.ReadAllText(Restored.File("d.txt", Path.Combine(Root, "restored", "files")).LongName))
        End Using
    End Sub

End Class
