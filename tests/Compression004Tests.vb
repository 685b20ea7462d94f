Imports cc.NorlaRix
Imports cc.NorlaRix.Data
Imports IOFile = System.IO.File

''' <summary>004: zip archives, packs and compressors, on the Xceed stand-in (stubs/Xceed).</summary>
Public Class Compression004Tests

    ''' <summary>A new folder "in" with a.txt, b.log and sub/c.txt, under a new temp folder.</summary>
    Private Shared Function Sources(Name As String) As Dir
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixTests"
        Dim Root = NewTempDir(Name)
        Directory.CreateDirectory(Path.Combine(Root, "in", "sub"))
        IOFile.WriteAllText(Path.Combine(Root, "in", "a.txt"), "alpha")
        IOFile.WriteAllText(Path.Combine(Root, "in", "b.log"), "bravo")
        IOFile.WriteAllText(Path.Combine(Root, "in", "sub", "c.txt"), "charlie")
        Return New Dir(Path.Combine(Root, "in"))
    End Function

    Private Shared Function Disk(F As FileId) As String
        Return F.LongName.Replace("\", "/")
    End Function

    ''' <summary>The raw bytes of an entry, read past the code under test.</summary>
    Private Shared Function RawEntry(Zip As String, Name As String) As Byte()
        Using A As New System.IO.Compression.ZipArchive(IOFile.OpenRead(Zip)), M As New MemoryStream
            A.GetEntry(Name).Open().CopyTo(M)
            Return M.ToArray
        End Using
    End Function

    <Fact>
    Sub ZipFileAddsListsExtractsAndDeletes()
        Dim Src = Sources("zip")
        Dim Root = Src.Parent
        Dim Z As New ZipFile(Root.FileDir & "a.zip")
        Dim Seen As New List(Of String), Errors As New List(Of String)
        AddHandler Z.Progression, Sub(s, e) Seen.Add(e.Operation & " " & e.FileName & " " & e.PercentProcessed)
        AddHandler Z.ItemError, Sub(s, e) Errors.Add(e.Operation & " " & e.FileName)

        Assert.True(Z.Add(Src.File("a.txt")))
        Assert.False(Z.Add(Src.File("missing.txt")))
        Assert.True(Z.Add(Src, "*.txt", True))
        Assert.True(Z.Add({Src.File("b.log")}))
        Assert.Equal(3, Z.Count)
        Assert.Equal({"a.txt", "b.log", "c.txt"}, Z.FileNames.OrderBy(Function(n) n))
        Assert.Contains("Compressing c.txt 100", Seen)

        Dim Out = Root("out")
        Assert.Equal("alpha", Z.File("a.txt", Out).Content)
        Assert.Equal("charlie", Z.File(Array.IndexOf(Z.FileNames, "c.txt")).Content)
        Dim Logs = Z.Files("*.log", Out.LongName)
        Assert.Equal("bravo", Logs.Cast(Of Data.File).Single.Content)
        Assert.Equal(3, Z.ExtractAll(Root("all")).Count)
        Assert.Equal({"a.txt", "b.log", "c.txt"}, Directory.GetFiles(Disk(Root("all"))).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
        Assert.Contains("Extracting a.txt 100", Seen)
        ' A name without an extension is extracted as well.
        IOFile.WriteAllText(Disk(Src) & "/NOTES", "delta")
        Assert.True(Z.Add(Src.File("NOTES")))
        Assert.Equal(4, Z.ExtractAll(Root("all2")).Count)

        Z.Delete("c.txt")
        Z.Delete("missing.txt")
        Assert.Equal(3, New ZipFile(Z.LongName).Count)
        Assert.Equal({"Delete Zip File missing.txt"}, Errors)
    End Sub

    ''' <summary>With IncludePath the folders are kept both ways; an entry climbing out with ".." is refused.</summary>
    <Fact>
    Sub ZipFileKeepsFoldersAndBlocksClimbingEntries()
        Dim Src = Sources("zippath")
        Dim Root = Src.Parent
        Dim Z As New ZipFile(Root.FileDir & "a.zip") With {.IncludePath = True}
        Assert.True(Z.Add(Src, True))
        Dim C = Z.FileLongNames.Single(Function(n) n.EndsWith("\c.txt"))
        Assert.EndsWith("\in\sub\c.txt", C)
        Assert.Contains(Z.DirNames, Function(n) n.EndsWith("\in\sub"))
        Dim Out = Root("out")
        Dim F = Z.File(C, Out)
        Assert.Equal(Disk(Out) & C.Replace("\", "/"), Disk(F))
        Assert.Equal("charlie", F.Content)
        Assert.Equal(3, Z.ExtractAll(Root("all")).Count)
        Assert.Equal("charlie", IOFile.ReadAllText(Disk(Root("all")) & C.Replace("\", "/")))
        ' An entry in a folder is deleted by its relative name.
        Z.Delete(C.Substring(1))
        Assert.DoesNotContain(C, Z.FileLongNames)

        Using A As New System.IO.Compression.ZipArchive(IOFile.Create(Disk(Root) & "/evil.zip"), System.IO.Compression.ZipArchiveMode.Create)
            Using W As New StreamWriter(A.CreateEntry("docs/../../evil.txt").Open) : W.Write("evil") : End Using
        End Using
        Dim Evil As New ZipFile(Root.FileDir & "evil.zip") With {.IncludePath = True}
        Dim Errors As New List(Of String)
        AddHandler Evil.ItemError, Sub(s, e) Errors.Add(e.Exeption.Message)
        Assert.Null(Evil.File(Evil.FileLongNames.Single, Out))
        Assert.StartsWith("Entry path leaves the destination folder", Errors.Single)
        Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(Disk(Root)), "evil.txt", SearchOption.AllDirectories))
    End Sub

    ''' <summary>An entry keeps its file's time, with and without a password, and gives it to the extracted file.</summary>
    <Fact>
    Sub ZipFileKeepsTheFilesTimes()
        Dim Src = Sources("ziptime")
        Dim Time As New Date(2021, 3, 4, 5, 6, 8)
        IOFile.SetLastWriteTime(Disk(Src.File("a.txt")), Time)
        For Each Password In {Nothing, "secret"}
            Dim Z As New ZipFile(Src.Parent.FileDir & If(Password, "plain") & ".zip") With {.Password = Password}
            Assert.True(Z.Add(Src.File("a.txt")))
            Dim Out = Src.Parent(If(Password, "plain"))
            Assert.Equal("alpha", New ZipFile(Z.LongName) With {.Password = Password}.File("a.txt", Out).Content)
            Assert.Equal(Time, IOFile.GetLastWriteTime(Disk(Out) & "/a.txt"))
        Next
    End Sub

    <Fact>
    Sub ZipFilePasswordIsNeededToExtract()
        Dim Src = Sources("zippw")
        Dim Name = Src.Parent.FileDir & "a.zip"
        Dim Z As New ZipFile(Name) With {.Password = "secret"}
        Assert.True(Z.Add(Src.File("a.txt")))
        Dim Plain As New ZipFile(Name)
        Assert.Equal(1, Plain.Count)
        Assert.Null(Plain.File("a.txt", Src.Parent("wrong")))
        Dim Wrong As New ZipFile(Name) With {.Password = "other"}
        Assert.Null(Wrong.File("a.txt", Src.Parent("wrong")))
        Assert.False(IOFile.Exists(Disk(Src.Parent("wrong")) & "/a.txt"))
        ' A failed extraction is not held against the calls after it.
        Assert.True(Wrong.Add({Src.File("b.log")}))
        Assert.Null(Wrong.File("a.txt", Src.Parent("wrong")))
        Wrong.Password = "secret"
        Assert.Equal("alpha", Wrong.File("a.txt", Src.Parent("again")).Content)
        Dim Right As New ZipFile(Name) With {.Password = "secret"}
        Assert.Equal("alpha", Right.File("a.txt", Src.Parent("right")).Content)
    End Sub

    ''' <summary>CryptKey encrypts each entry (EncryptContent) or the whole archive through the core's Crypt.</summary>
    <Fact>
    Sub ZipFileEncryptsContentOrTheWholeArchive()
        Dim Src = Sources("zipcry")
        Dim Root = Src.Parent
        Dim Z As New ZipFile(Root.FileDir & "a.zip") With {.CryptKey = "key", .EncryptContent = True}
        Assert.True(Z.Add(Src.File("a.txt")))
        Assert.Equal({"a.txt.Cry"}, Z.FileNames)
        Assert.False(Src.File("a.txt.Cry").Exists)
        Assert.NotEqual("alpha", System.Text.Encoding.ASCII.GetString(RawEntry(Disk(Z), "a.txt.Cry")))
        Dim Reader As New ZipFile(Root.FileDir & "a.zip") With {.CryptKey = "key"}
        Dim F = Reader.File("a.txt.Cry", Root("out"))
        Assert.Equal("a.txt", F.Name)
        Assert.Equal("alpha", F.Content)
        Assert.Equal({"a.txt"}, Directory.GetFiles(Disk(Root("out"))).Select(Function(n) Path.GetFileName(n)))
        Reader.Decrypt()
        Assert.Equal({"a.txt"}, Reader.FileNames)
        Assert.Equal("alpha", System.Text.Encoding.ASCII.GetString(RawEntry(Disk(Reader), "a.txt")))

        Dim Whole As New ZipFile(Root.FileDir & "b.zip") With {.CryptKey = "key"}
        Whole.Add(Src.File("b.log"))
        Assert.Same(Whole, Whole.Encrypt())
        Assert.Equal("b.zip.Cry", Whole.Name)
        Assert.False(IOFile.Exists(Disk(Root) & "/b.zip"))
        Whole.Decrypt()
        Assert.Equal("b.zip", Whole.Name)
        Assert.False(IOFile.Exists(Disk(Root) & "/b.zip.Cry"))
        Assert.Equal("bravo", Whole.File("b.log", Root("out")).Content)
    End Sub

    ''' <summary>An entry takes a new name; an empty file is stored as it is with EncryptContent, and kept.</summary>
    <Fact>
    Sub ZipFileAddsUnderANewNameAndKeepsAnEmptySource()
        Dim Src = Sources("zipname")
        IOFile.WriteAllText(Disk(Src) & "/empty.txt", "")
        Dim Z As New ZipFile(Src.Parent.FileDir & "a.zip")
        Assert.True(Z.Add(Src.File("a.txt"), "renamed.txt"))
        Z.CryptKey = "key" : Z.EncryptContent = True
        Assert.True(Z.Add(Src.File("empty.txt")))
        Assert.True(IOFile.Exists(Disk(Src) & "/empty.txt"))
        Assert.Equal({"empty.txt", "renamed.txt"}, Z.FileNames.OrderBy(Function(n) n))
    End Sub

    ''' <summary>The date goes into the name as the German program writes it, and is read back.</summary>
    <Fact>
    Sub ZipFileNameCarriesTheDate()
        Dim Src = Sources("zipdate")
        Dim Before = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim Z As New ZipFile(Src.Parent.FileDir & "Backup.zip")
            Z.Add(Src.File("a.txt"))
            Dim Stamp As New Date(2024, 3, 15, 14, 30, 5)
            Z.SetDateInName(Stamp)
            Assert.Equal("2024.03.15 14.30.05_Backup.zip", Z.Name)
            Assert.True(IOFile.Exists(Disk(Z)))
            Assert.Equal(Stamp, Z.GetDateInName())
            Z.SetDateInName(0, Stamp.AddDays(1), "yyyy/MM/dd HH/mm/ss", "-"c)
            Assert.Equal("2024-03-16 14-30-05_2024-03-15 14-30-05_Backup.zip", Z.Name)
            Assert.Equal(Stamp.AddDays(1), Z.GetDateInName(0, "-"c))
            ' The archive is read under its new name; a date put at a later part moves only the parts from there on.
            Assert.Equal({"a.txt"}, Z.FileNames)
            Z.SetDateInName(2, Stamp.AddDays(2), "yyyy/MM/dd HH/mm/ss", "-"c)
            Assert.Equal("2024-03-16 14-30-05_2024-03-15 14-30-05_2024-03-17 14-30-05_Backup.zip", Z.Name)
            ' A month-first culture reads the same date.
            System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Assert.Equal(Stamp.AddDays(1), Z.GetDateInName(0, "-"c))
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = Before
        End Try
    End Sub

    <Fact>
    Sub ZipCompressorRoundTrips()
        Dim Src = Sources("compressor")
        Dim Temp = Src.Parent("temp")
        Temp.Create()
        Dim C As New ZipCompressor With {.TempDir = Temp}
        Dim Content = System.Text.Encoding.ASCII.GetBytes(String.Concat(Enumerable.Repeat("0123456789", 1000)))
        Dim Packed = C.Compress(Content)
        Assert.True(Packed.Length < Content.Length \ 10)
        Dim Before = Directory.GetFiles(Disk(Temp))
        Assert.Equal(Content, C.Decompress(Packed))
        Assert.Empty(Directory.GetFiles(Disk(Temp)).Except(Before))

        Dim One = C.Compress(Src.File("a.txt"))
        Assert.Equal("alpha", C.Decompress(One).Cast(Of Data.File).Single.Content)
        Dim Both As New Files
        Both.Add(Src.File("b.log"))
        Both.Add(Src("sub").File("c.txt"))
        Dim Out = C.Decompress(C.Compress(Both)).Cast(Of Data.File).Select(Function(f) f.Content)
        Assert.Equal({"bravo", "charlie"}, Out.OrderBy(Function(t) t))
    End Sub

    ''' <summary>A pack lists what it holds in a manifest stored inside it; numbered packs follow on from the highest.</summary>
    <Fact>
    Sub PackKeepsAManifestAndProgressivPacksCountOn()
        Dim Src = Sources("pack")
        Dim Root = Src.Parent
        Dim P As New Pack(Root.FileDir & "Backup.zip")
        Assert.True(P.Add(Src.File("a.txt")))
        Assert.True(P.Add(Src.File("b.log")))
        P.Close(True)
        Assert.False(IOFile.Exists(Disk(Root) & "/Backup.Manifest"))
        Dim Again As New Pack(Root.FileDir & "Backup.zip")
        Assert.Equal({"a.txt", "b.log", "Backup.Manifest"}.OrderBy(Function(n) n), Again.FileNames.OrderBy(Function(n) n))
        Assert.Equal("1.0", Again.Manifest.Value("Version"))
        Dim Files = Again.Manifest.Box("Files")
        Assert.Equal("b.log", Files.Box("File1").Value("Name"))
        Assert.Equal("5", Files.Box("File1").Value("Size"))
        Assert.Equal(Src.File("b.log").LastTime, Text.Time.FromField(Files.Box("File1").Value("Time")), TimeSpan.FromSeconds(1))

        Dim Logs = Root("logs")
        Logs.Create()
        Dim Seven As New ProgressivPack(Logs, "Log", 7, 3, ".zip")
        Seven.Add(Src.File("a.txt"))
        Assert.Equal("Log007.zip", Seven.Name)
        Assert.Equal(Logs.FileDir & "Log008.zip", ProgressivPack.GetNextProgressivName(Logs, "Log", 3, ".zip"))
        Dim Eight As New ProgressivPack(Logs, "Log", 8, 3, ".zip")
        Eight.Add(Src.File("b.log"))
        Assert.Equal(8, ProgressivPack.GetLastProgressivNumber(Logs, "Log", 3, ".zip"))
        Assert.Equal("Log008.zip", ProgressivPack.GetLastProgressivPack(Logs, "Log", 3, ".zip").Name)
    End Sub

    <Fact>
    Sub TextCompressionRoundTrips()
        Dim Original = String.Concat(Enumerable.Repeat("Grüße aus Zürich, 100 € – ", 40))
        Dim Packed = Text21.Compression.Compress(Original)
        Assert.True(Packed.Length < Original.Length \ 5)
        Assert.Equal(Original, Text21.Compression.Decompress(Packed))
    End Sub


    <Fact>
    Sub ProgressivPacksCountOnPastTheirWidth()
        Dim Logs = Sources("wide").Parent("logs")
        Logs.Create()
        IOFile.WriteAllText(Disk(Logs) & "/Log999.zip", "")
        IOFile.WriteAllText(Disk(Logs) & "/Log1000.zip", "")
        Assert.Equal(1000, ProgressivPack.GetLastProgressivNumber(Logs, "Log", 3, ".zip"))
        Assert.Equal(Logs.FileDir & "Log1001.zip", ProgressivPack.GetNextProgressivName(Logs, "Log", 3, ".zip"))
    End Sub
End Class
