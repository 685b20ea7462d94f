Imports cc.NorlaRix.Update

''' <summary>001: the self-extracting unpacker, through StartForm as the program starts it.</summary>
<Collection("Windows")>
Public Class Unpacker001Tests

    Shared ReadOnly IndexDate As Date = Date.FromOADate(45306.5)

    <Fact>
    Sub UnpackIntoChosenFolder()
        Dim Target = NewTempDir("unpack")
        Dim Form As New StartForm
        Form.Show()
        Form.txDir.Text = Target
        Assert.False(Form.bRun.Enabled)
        Form.chConfirm.Checked = True
        Assert.True(Form.bRun.Enabled)
        Form.txDir.Text = "  "
        Assert.False(Form.bRun.Enabled)
        Form.txDir.Text = Target

        Dim Boxes = AnswerDialogs(Sub() Form.bRun.PerformClick())

        Assert.Equal(1, Boxes.Count)
        Assert.True(Form.IsDisposed)
        Dim AI = Path.Combine(Target, "AI_Master")
        For Each Name In {"Software/AI_Master.exe", "Software/NorlaRix.System.dll", "Software/NorlaRix.Remoting.XmlSerializers.dll",
                          "Software/tx28_htm.dll", "Documents/EULA_AGB.pdf", "Documents/Anleitung.pdf", "Documents/Markdig_License.txt",
                          "SystemRequirements/vcredist_x86.exe", "SystemRequirements/Systemvoraussetzungen.txt", "Anleitung.pdf"}
            Dim F = Path.Combine(AI, Name)
            Assert.True(File.Exists(F), Name)
            Assert.StartsWith("Placeholder for", File.ReadAllText(F))
        Next
        Assert.Equal(IndexDate, File.GetLastWriteTime(Path.Combine(AI, "Software", "NorlaRix.System.dll")))
        Assert.Empty(Directory.GetFiles(AI, "Icon48is*", SearchOption.AllDirectories))
        Assert.Empty(Directory.GetFiles(AI, "FilesIndex*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Sub ShowEulaWritesItToTemp()
        Dim Temp = NewTempDir("temp")
        Environment.SetEnvironmentVariable("Temp", Temp)
        Dim Form As New StartForm
        Form.Show()
        Form.bEula.PerformClick()
        Form.Close()
        Assert.StartsWith("Placeholder for EULA_AGB.pdf", File.ReadAllText(Path.Combine(Temp, "EULA_AGB.Pdf")))
    End Sub

    ''' <summary>The fixed developer folders resolve under the working folder here.</summary>
    <Fact>
    Sub CreateIndexWritesTheIndexAndEnds()
        Dim Work = NewTempDir("index")
        Dim Docs = Path.Combine(Work, "I:", "CC", "NorlaRix", "AI", "Dokumente")
        Directory.CreateDirectory(Path.Combine(Docs, "Install", "Pack"))
        Directory.CreateDirectory(Path.Combine(Docs, "Install", "InstallTest"))
        Directory.CreateDirectory(Path.Combine(Docs, "EULA"))
        File.WriteAllText(Path.Combine(Docs, "Install", "Pack", "NorlaRix.System.dll"), "12345")
        File.WriteAllText(Path.Combine(Docs, "Install", "InstallTest", "Old.txt"), "old")
        File.WriteAllText(Path.Combine(Docs, "EULA", "EULA_AGB.pdf"), "eula")
        File.WriteAllText(Path.Combine(Docs, "EULA", "Anleitung.pdf"), "manual!")
        Dim Stamp = New Date(2024, 3, 1, 12, 0, 0)
        File.SetLastWriteTime(Path.Combine(Docs, "EULA", "Anleitung.pdf"), Stamp)

        Dim Exe = GetType(StartForm).Assembly.Location
        Dim Info As New ProcessStartInfo("mono", """" & Exe & """ $CreateIndex") With {.WorkingDirectory = Work, .UseShellExecute = False}
        Using P = Process.Start(Info)
            Assert.True(P.WaitForExit(60000))
            Assert.Equal(0, P.ExitCode)
        End Using

        Dim Lines = File.ReadAllLines(Path.Combine(Docs, "Install", "InstallTest", "FilesIndex.Txt")).Where(Function(l) l > "").ToList
        Assert.Equal(3, Lines.Count)
        Assert.StartsWith("NorlaRix.System.dll/5/", Lines(0))
        Assert.StartsWith("EULA_AGB.pdf/4/", Lines(1))
        Assert.Equal("Anleitung.pdf/7/" & Stamp.ToOADate.ToString(Globalization.CultureInfo.InvariantCulture), Lines(2))
        Assert.False(File.Exists(Path.Combine(Docs, "Install", "InstallTest", "Old.txt")))
    End Sub

    ''' <summary>Every line of the FilesIndex resource is one entry; blank lines are skipped, and names are kept with their dots.</summary>
    <Fact>
    Sub IndexParsing()
        Dim Index As New IndexFiles
        Assert.Equal(46, Index.Count)
        Assert.DoesNotContain(Index, Function(i) i.Name = "")
        Dim Entry = Index.GetIndexFile("NorlaRix.Remoting.XmlSerializers.dll")
        Assert.NotNull(Entry)
        Assert.Equal(IndexDate, Entry.FileDate)
        Assert.Null(Index.GetIndexFile("NorlaRix_Remoting_XmlSerializers.dll"))
    End Sub

End Class
