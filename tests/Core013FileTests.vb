Imports cc
Imports cc.NorlaRix
Imports cc.NorlaRix.Data

''' <summary>Helpers of the 013 tests: the data licence as 001's StartForm sets it, and an application name.</summary>
Module Core013
    Sub Licensed()
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixTests"
    End Sub

    ''' <summary>A new empty folder as 013's Dir.</summary>
    Function NewDir(Name As String) As Dir
        Licensed()
        Return New Dir(NewTempDir(Name))
    End Function
End Module

''' <summary>013: localised text, files and folders.</summary>
Public Class Core013FileTests

    <Fact>
    Sub LanguageGivesTheTextOfTheApplicationLanguage()
        Licensed()
        Dim Before = cc.NorlaRix.Application.LanguageId
        Try
            cc.NorlaRix.Application.LanguageId = World.LanguageIds.German
            Assert.Equal("Datei", [To].Language("Datei", "File", "File(en)"))
            cc.NorlaRix.Application.LanguageId = World.LanguageIds.Italian
            Assert.Equal("File", [To].Language("Datei", "File", "File(en)"))
            cc.NorlaRix.Application.LanguageId = World.LanguageIds.French
            Assert.Equal("File(en)", [To].Language("Datei", "File", "File(en)"))
        Finally
            cc.NorlaRix.Application.LanguageId = Before
        End Try
    End Sub

    <Fact>
    Sub FilesAreCreatedCopiedMovedAndDeleted()
        Dim D = NewDir("files")
        Dim F = D.File("a.txt")
        F.Content = "hello"
        Assert.True(F.Exists)
        Assert.Equal("hello", F.Content)
        Dim C = F.Copy(D("sub"))
        Assert.True(C.Done)
        Assert.Equal("hello", System.IO.File.ReadAllText(Path.Combine(D.DirectoryInfo.FullName, "sub", "a.txt")))
        Assert.True(C.File.Verify(F))
        Dim M = C.File.Move(D.File("b.txt"))
        Assert.True(M.Done)
        Assert.False(C.File.Exists)
        Assert.Equal(2, D.Files("*.txt").Count)
        Assert.Single(D.Files("b*"))
        Assert.True(M.File.Delete())
        Assert.False(M.File.Exists)
    End Sub

    <Fact>
    Sub FoldersAreCopiedVerifiedSyncedAndDeleted()
        Dim D = NewDir("dirs")
        Dim Source = D("source")
        Assert.True(Source.Create)
        Source.File("one.txt").Content = "1"
        Source.File("two.dat").Content = "22"
        Source("deep").Create()
        Source("deep").File("three.txt").Content = "333"
        Assert.True(Source.Copy(D.LongName, "copy", True))
        Assert.Equal("333", D("copy\deep").File("three.txt").Content)
        Assert.Null(Source.VerifyFiles(D("copy")))

        Dim Target = D("target")
        Assert.True(Source.SyncDir(Target))
        Assert.Null(Source.VerifyFiles(Target))
        Source.File("one.txt").Content = "changed"
        Dim Differ = Source.VerifyFiles(Target)
        Assert.Equal("one.txt", Differ.Single.Name)
        Assert.True(Source.SyncDir(Target))
        Assert.Equal("changed", Target.File("one.txt").Content)

        Assert.Equal({"deep"}, Source.Dirs.Select(Function(x) x.Name))
        Source.DeleteFiles("*.dat")
        Assert.Equal({"one.txt"}, Source.Files.Select(Function(x) x.Name))
        Source.Delete()
        Assert.False(Source.Exists)
        Assert.False(D("empty").Exists)
        Assert.False(D("empty").SyncDir(Target))
        ' A target that can't be made (a file of that name stands there) is a failed sync.
        D.File("blocked").Content = "a file"
        Assert.False(Target.SyncDir(D("blocked")))
    End Sub

    <Fact>
    Sub TempAndLogFiles()
        Licensed()
        Dim T As New TempFile("txt")
        Assert.Equal("txt", T.Ext)
        Assert.False(T.Exists)
        T.Content = "temp"
        Assert.True(T.Exists)
        Assert.True(Application.Directories.TempDir = T.Dir)
        T.Delete()

        Dim D = NewDir("log")
        Dim L As New LogFile(D.File("app.log"))
        L.Log("Started")
        L.Log("Files", "3")
        L.Log("Done:", "yes", True)
        Assert.Equal({"Started", "Files:  " & vbTab & "3", "Done:  " & vbTab & "yes", ""}, L.ContentAscii.Split({Environment.NewLine}, StringSplitOptions.None).Take(4))
        Dim Timed As New LogFile(D.File("time.log"), LogFile.LogFileTypes.LogTime)
        Dim First = Timed.ContentAscii.Split({Environment.NewLine}, StringSplitOptions.None)(0)
        Assert.StartsWith("Start:  " & vbTab, First)
        Assert.Equal(64 + 1 + 3 * 12, First.Length)
        L.Enabled = False
        L.Log("not written")
        Assert.DoesNotContain("not written", L.Content)
    End Sub
End Class
