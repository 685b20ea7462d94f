Imports WinCoCopy

''' <summary>
''' 015: WinCo Copy, through Form1 and AutoCopy as the program joins them, on folders that each test
''' makes. The program's own start sets a placeholder key, so the tests begin behind the licence
''' check with the developer key, as 001's StartForm does.
''' </summary>
<Collection("Windows")>
Public Class WinCoCopy015Tests
    Implements IDisposable

    ''' <summary>AutoCopy.Log goes to the working folder: every test here works in RunDir, where a log of an earlier run waits.</summary>
    Shared ReadOnly RunDir As String = NewRunDir()
    ReadOnly OldDir As String = Environment.CurrentDirectory
    ReadOnly Work As String = NewTempDir("winco")
    ReadOnly Source As String = Path.Combine(Work, "Source")
    ReadOnly Target As String = Path.Combine(Work, "WinCo", "Data")
    ReadOnly Update As String = Path.Combine(Work, "Update")
    ReadOnly Ini As String = Path.Combine(Work, "AutoCopy.ini")
    Shared ReadOnly Stamp As New Date(2024, 3, 1, 12, 0, 0)

    Shared Function NewRunDir() As String
        Dim D = NewTempDir("winco-run")
        File.WriteAllText(Path.Combine(D, "AutoCopy.Log"), "earlier run" & vbCrLf)
        Return D
    End Function

    Sub New()
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim Checked As New cc.NorlaRix.Data.File(Ini) ' a data path checks the key; a passed check holds for the process
        Environment.CurrentDirectory = RunDir
        Directory.CreateDirectory(Source)
        Directory.CreateDirectory(Target)
        WriteIni(Source, Target, Update)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = OldDir
    End Sub

    ''' <summary>AutoCopy.ini as the program reads it, given as IniFile=path the way the command line gives it.</summary>
    Sub WriteIni(SourceDir As String, TargetDir As String, UpdateDir As String)
        File.WriteAllText(Ini, "SourceDir=" & SourceDir & vbCrLf & "TargetDir=" & TargetDir & vbCrLf & "UpdateDir=" & UpdateDir & vbCrLf)
        cc.NorlaRix.Application.Args.RemoveByName("IniFile")
        cc.NorlaRix.Application.Args.Add("IniFile", Ini)
    End Sub

    Shared Sub Put(Dir As String, Name As String, Text As String, Optional Time As Date = Nothing)
        Directory.CreateDirectory(Dir)
        Dim F = Path.Combine(Dir, Name)
        File.WriteAllText(F, Text)
        File.SetLastWriteTime(F, If(Time = Nothing, Stamp, Time))
    End Sub

    ''' <summary>
    ''' Shows Form1 as the program does; its first activation lists the files. Without a window
    ''' manager (bare Xvfb) Mono raises no Activated, so the test raises it as one would.
    ''' </summary>
    Shared Function Open() As Form1
        Dim Form As New Form1
        Form.Show()
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, {EventArgs.Empty})
        Return Form
    End Function

    Shared Function Rows(Form As Form1) As List(Of String)
        Return Form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(n) n, StringComparer.Ordinal).ToList
    End Function

    <Fact>
    Sub ListsWhatDiffersOnFirstActivation()
        Put(Source, "WinCo2024.WCo", New String("w"c, 2048))
        Put(Update, "WinCo.Exe", New String("x"c, 1024))

        Dim Form = Open()

        Assert.Equal({"WinCo.Exe", "WinCo2024.WCo"}, Rows(Form))
        Assert.Equal(Source, Form.Label4.Text.Replace("\", "/"))
        Assert.Equal("3.00 KB", Form.Label7.Text)
        Assert.Equal("2", Form.Label8.Text)
        Assert.True(Form.bCopy.Enabled)
        Form.Close()
    End Sub

    <Fact>
    Sub AMissingFolderListsNothing()
        Put(Source, "WinCo2024.WCo", "data")
        WriteIni(Source, Path.Combine(Work, "Missing"), Update)

        Dim Form = Open()

        Assert.Empty(Rows(Form))
        Assert.False(Form.bCopy.Enabled)
        Form.Close()
    End Sub

    ''' <summary>WinCo????, Events????, Arch????, Catalog? and Catalog??, Pictures and Parameters, in any case.</summary>
    <Fact>
    Sub OnlyWinCoDataNamesAreListed()
        For Each Name In {"WinCo2024.WCo", "Events2024.WCo", "Arch2023.WCo", "Catalog1.WCo", "Catalog12.WCo", "Pictures.WCo", "PARAMETERS.WCo",
                          "WinCo24.WCo", "Catalog123.WCo", "Pictures2.WCo", "Notes.WCo", "WinCo2024.bak"}
            Put(Source, Name, Name)
        Next

        Dim Form = Open()

        Assert.Equal({"Arch2023.WCo", "Catalog1.WCo", "Catalog12.WCo", "Events2024.WCo", "PARAMETERS.WCo", "Pictures.WCo", "WinCo2024.WCo"}, Rows(Form))
        Form.Close()
    End Sub

    ''' <summary>A target file of the same length written less than 2 s apart counts as copied.</summary>
    <Fact>
    Sub FilesThatVerifyAreNotListed()
        Put(Source, "WinCo2021.WCo", "same", Stamp)
        Put(Target, "WinCo2021.WCo", "same", Stamp.AddSeconds(1))
        Put(Source, "WinCo2022.WCo", "same", Stamp)
        Put(Target, "WinCo2022.WCo", "same", Stamp.AddSeconds(3))
        Put(Source, "WinCo2023.WCo", "longer", Stamp)
        Put(Target, "WinCo2023.WCo", "short", Stamp)
        Put(Source, "WinCo2024.WCo", "new", Stamp)

        Dim Form = Open()

        Assert.Equal({"WinCo2022.WCo", "WinCo2023.WCo", "WinCo2024.WCo"}, Rows(Form))
        Form.Close()
    End Sub

    <Fact>
    Sub CopyCopiesTheListAndSyncsTheUpdateFolder()
        Put(Source, "WinCo2024.WCo", "new data")
        Put(Target, "WinCo2024.WCo", "old")
        Put(Source, "Parameters.WCo", "parameters")
        Put(Update, "WinCo.Exe", "program")
        Put(Update, "WinCo.Pdf", "manual")
        Dim Form = Open()
        Dim Listed = Form.ListView1.Items.Cast(Of ListViewItem).ToList

        Dim Boxes = AnswerDialogs(Sub() Form.bCopy.PerformClick())

        Assert.Equal({"WinCo Copy for Notebook"}, Boxes)
        Assert.True(Form.IsDisposed)
        Assert.Equal("new data", File.ReadAllText(Path.Combine(Target, "WinCo2024.WCo")))
        Assert.Equal("parameters", File.ReadAllText(Path.Combine(Target, "Parameters.WCo")))
        Assert.Equal({0, 0}, Listed.Where(Function(i) i.Text.EndsWith(".WCo")).Select(Function(i) i.ImageIndex))
        Dim Synced = Path.Combine(Work, "WinCo", "SystemFiles", "Update")
        Assert.Equal("program", File.ReadAllText(Path.Combine(Synced, "WinCo.Exe")))
        Assert.Equal("manual", File.ReadAllText(Path.Combine(Synced, "WinCo.Pdf")))
    End Sub

    ''' <summary>Cancel is read between files: the click, handled while the copy lets the form take input, lets the file in hand finish.</summary>
    <Fact>
    Sub CancelStopsBetweenFiles()
        Put(Source, "WinCo2023.WCo", "one")
        Put(Source, "WinCo2024.WCo", "two")
        Put(Update, "WinCo.Exe", "program")
        Dim Form = Open()

        Form.BeginInvoke(Sub() Form.CancelButton.PerformClick())
        AnswerDialogs(Sub() Form.bCopy.PerformClick())

        Assert.Single(Directory.GetFiles(Target))
        Assert.False(Directory.Exists(Path.Combine(Work, "WinCo", "SystemFiles")))
    End Sub

    <Fact>
    Sub SettingsRepointTheFoldersAndWriteTheIni()
        Put(Source, "WinCo2024.WCo", "data")
        Dim Notebook = Path.Combine(Work, "Notebook", "Data")
        Directory.CreateDirectory(Notebook)
        Dim Form = Open()
        Dim Before = File.ReadAllText(Ini)

        Dim Boxes = AnswerDialogs(Sub() Form.bSettings.PerformClick(), DialogResult.Cancel)
        Assert.Equal({cc.To.Language("Einstellungen", "Impostazioni", "Settings")}, Boxes)
        Assert.Equal(Before, File.ReadAllText(Ini))

        Dim Shown As String = Nothing
        Dim Timer As New Timer With {.Interval = 150}
        AddHandler Timer.Tick, Sub()
                                   For Each F In Application.OpenForms.OfType(Of SettingsFrm).ToList
                                       Shown = F.txTargetDir.Text
                                       F.txTargetDir.Text = Notebook
                                       F.bOK.PerformClick()
                                   Next
                               End Sub
        Timer.Start()
        Form.bSettings.PerformClick()
        Timer.Stop()

        Assert.Equal(Target, Shown)
        Assert.Equal("SourceDir=" & Source & vbCrLf & "TargetDir=" & Notebook & vbCrLf & "UpdateDir=" & Update & vbCrLf, File.ReadAllText(Ini))
        AnswerDialogs(Sub() Form.bCopy.PerformClick())
        Assert.Equal("data", File.ReadAllText(Path.Combine(Notebook, "WinCo2024.WCo")))
        Assert.Empty(Directory.GetFiles(Target))
    End Sub

    ''' <summary>The first line of a run deletes the log of the run before.</summary>
    <Fact>
    Sub EachRunLogsAfresh()
        Dim Form = Open()
        Form.Close()

        Dim Log = File.ReadAllText(Path.Combine(RunDir, "AutoCopy.Log"))
        Assert.DoesNotContain("earlier run", Log)
        Assert.Contains("Beginn", Log)
        Assert.Contains("Actived", Log)
        Assert.Contains("FillListView", Log)
    End Sub

End Class
