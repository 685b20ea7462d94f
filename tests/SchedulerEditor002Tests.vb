Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Scheduler
Imports Minute = cc.NorlaRix.Time.Minute

''' <summary>
''' 002, the scheduler's editor: TasksEditor on a window as NorlaRix.Scheduler.Editor.exe shows it,
''' on a settings file in a temp folder, behind the licence checks (LicensedScheduler); its dialogs
''' are worked through their own controls.
''' </summary>
Public Class SchedulerEditor002Tests
    Implements IDisposable

    Private ReadOnly Root As String = NewTempDir("editor002")
    Private ReadOnly Window As New Form With {.Size = New System.Drawing.Size(760, 520)}
    Private ReadOnly Editor As New TasksEditor With {.Dock = DockStyle.Fill}

    Public Sub New()
        cc.NorlaRix.Application.LanguageId = cc.World.LanguageIds.English
        cc.NorlaRix.Registry.Set("Software\NorlaRix\Scheduler", "ShowGroups", "-1")
        LicensedScheduler(Root)
        ' The editor sets its placeholder keys again when it starts: the test's keys take effect before
        cc.NorlaRix.Backup.Licenser.Validate()
        Window.Controls.Add(Editor)
        Window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Dispose()
    End Sub

    Private ReadOnly Property SettingsFile As String
        Get
            Return Path.Combine(Root, "NorlaRix.Scheduler.Settings.Xml")
        End Get
    End Property

    ''' <summary>The tasks as the service reads them from the file.</summary>
    Private Function Stored() As DataBox
        Return New DataBox("Settings", SettingsFile).Box("Tasks")
    End Function

    Private Function List() As ListView
        Return DirectCast(Editor.Controls.Find("ListView1", True).Single, ListView)
    End Function

    Private Function Button(Name As String) As ToolStripItem
        Dim Items = Editor.Controls.Find("ToolStrip1", True).Cast(Of ToolStrip).Single.Items
        Return Items.Cast(Of ToolStripItem).Concat(DirectCast(Items("bProtocols"), ToolStripDropDownItem).DropDownItems.Cast(Of ToolStripItem)).Single(Function(I) I.Name = Name)
    End Function

    Private Sub Choose(Dialog As Form, Key As String, Item As String)
        DirectCast(Dialog.Controls(Key), ComboBox).SelectedItem = Item
    End Sub

    Private Sub Check(Dialog As Form, Key As String)
        DirectCast(Dialog.Controls(Key), CheckBox).Checked = True
    End Sub

    Private Function AddTask(Text As String, Type As TaskTypes, Group As String) As DataBox
        Dim Settings As New DataBox("Settings", SettingsFile)
        Dim Task = Settings.Box("Tasks").Box(Guid.NewGuid.ToString("N"))
        Task.Value("Text") = Text
        Task.IntegerValue("Type") = Type
        Task.Value("Group") = Group
        Task.Value("Execution") = "Daily"
        Task.Value("Active") = If(Group = "", "0", "1")
        Settings.SaveToFile()
        Return Task
    End Function

    Private Sub Select_(Index As Integer)
        List.SelectedItems.Clear()
        List.Items(Index).Selected = True
    End Sub

    <Fact>
    Sub List_TheTasksInTheirGroups()
        AddTask("Copy", TaskTypes.Backup, "Night")
        AddTask("Report", TaskTypes.Executable, "")
        Editor.Fill(New Dir(Root))
        Dim Items = List.Items.Cast(Of ListViewItem).ToList
        Assert.Equal({"Copy", "Report"}, Items.Select(Function(I) I.Text))
        Assert.Equal("Night", Items(0).Group.Header)
        Assert.Null(Items(1).Group)
        Assert.Equal({1, 0}, Items.Select(Function(I) I.ImageIndex))
        Assert.NotEqual(Items(0).SubItems(3).Text, Items(1).SubItems(3).Text)
    End Sub

    <Fact>
    Sub NewEditCopyPasteDelete_TheFileHoldsATaskThatTheServiceFindsDue()
        Dim Start = Today.AddDays(1).AddHours(6).AddMinutes(30)
        Editor.Fill(New Dir(Root))
        ' Cancel keeps nothing
        WorkDialogs(Of Form)(Sub() Button("bNew").PerformClick(), Sub(D) D.DialogResult = DialogResult.Cancel)
        Assert.Equal(0, Stored.Boxes.Count)
        WorkDialogs(Of Form)(Sub() Button("bNew").PerformClick(),
                             Sub(D)
                                 D.Controls("Text").Text = "Nightly"
                                 D.Controls("File").Text = "/bin/true"
                                 DirectCast(D.Controls("StartTime"), DateTimePicker).Value = Start
                                 Check(D, "Active")
                                 Choose(D, "Execution", "Weekly")
                                 D.Controls("Weekly\Days").Text = CStr(CInt(Start.DayOfWeek))
                                 D.Controls("Weekly\Every").Text = "1"
                                 D.Controls("Password").Text = "secret"
                                 D.DialogResult = DialogResult.OK
                             End Sub)
        Dim Task = Stored.Boxes.Cast(Of DataBox).Single
        Assert.True(Task.BooleanValue("Active"))
        Assert.Equal("/bin/true", New SchedulerTask(Task).FileName)
        Assert.True(New SchedulerTask(Task).IsMature(New Minute(Start)))
        Assert.False(New SchedulerTask(Task).IsMature(New Minute(Start.AddDays(1))))
        Assert.DoesNotContain("secret", IO.File.ReadAllText(SettingsFile))
        Assert.Equal("Nightly", List.Items(0).Text)

        Select_(0)
        WorkDialogs(Of Form)(Sub() Button("bEdit").PerformClick(), Sub(D)
                                                                      Assert.Equal("secret", D.Controls("Password").Text)
                                                                      D.Controls("Text").Text = "Weekly run"
                                                                      D.DialogResult = DialogResult.OK
                                                                  End Sub)
        Assert.Equal({"Weekly run"}, Stored.Boxes.Cast(Of DataBox).Select(Function(B) B.Value("Text")))

        Button("bCopy").PerformClick()
        Button("bPaste").PerformClick()
        Dim Tasks = Stored.Boxes.Cast(Of DataBox).ToList
        Assert.Equal(2, Tasks.Count)
        Assert.NotEqual(Tasks(0).Name, Tasks(1).Name)
        Assert.Equal(Tasks(0).Value("Execution"), Tasks(1).Value("Execution"))

        Select_(0)
        AnswerDialogs(Sub() Button("bDelete").PerformClick(), DialogResult.Yes)
        Assert.Equal(1, Stored.Boxes.Count)
        Assert.Equal(1, List.Items.Count)
    End Sub

    <Fact>
    Sub RunNow_AProgramWithItsExitNotice()
        Dim Task = AddTask("Report", TaskTypes.Executable, "")
        Task.Value("File") = "/bin/true"
        Task.Parent.Parent.SaveToFile()
        Editor.Fill(New Dir(Root))
        Select_(0)
        Dim Seen = AnswerDialogs(Sub()
                                     Button("bStart").PerformClick()
                                     Dim Until = Now.AddSeconds(10)
                                     Do While Now < Until AndAlso Stored.Boxes.Cast(Of DataBox).Single.Box("Daily").Value("LastExecutionTime") = ""
                                         Application.DoEvents()
                                     Loop
                                     Until = Now.AddSeconds(3)
                                     Do While Now < Until
                                         Application.DoEvents()
                                     Loop
                                 End Sub)
        ' "The application runs", then "The application terminated"
        Assert.Equal({"Report", "Report"}, Seen)
        Assert.NotEqual("", Stored.Boxes.Cast(Of DataBox).Single.Box("Daily").Value("LastExecutionTime"))
    End Sub

    <Fact>
    Sub BackupTask_ItsFolderThroughAddFolder_RunNow()
        Dim Source = Path.Combine(Root, "source"), Destination = Path.Combine(Root, "destination")
        Directory.CreateDirectory(Source) : Directory.CreateDirectory(Destination)
        IO.File.WriteAllText(Path.Combine(Source, "a.txt"), "alpha")
        Editor.Fill(New Dir(Root))
        WorkDialogs(Of Form)(Sub() Button("bNew").PerformClick(),
                             Sub(D)
                                 If D.Controls.ContainsKey("SourceDir") Then
                                     D.Controls("SourceDir").Text = Source
                                     D.Controls("DestinationDir").Text = Destination
                                     Check(D, "ZipFiles") : Check(D, "CopyToDir")
                                     D.Controls("FilePattern").Text = "*.*"
                                     D.DialogResult = DialogResult.OK
                                 Else
                                     D.Controls("Text").Text = "Save"
                                     Choose(D, "Type", "Backup")
                                     DirectCast(D.Controls.Find("Button3", True).Single, System.Windows.Forms.Button).PerformClick()
                                     Assert.Equal({Source}, D.Controls.Find("ListView1", True).Cast(Of ListView).Single.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
                                     D.DialogResult = DialogResult.OK
                                 End If
                             End Sub)
        Dim Folder = Stored.Boxes.Cast(Of DataBox).Single.Box("BackupDirs").Boxes.Cast(Of DataBox).Single
        Assert.Equal(Destination, Folder.Value("DestinationDir"))
        Assert.True(Folder.BooleanValue("ZipFiles"))

        Select_(0)
        Dim Seen = AnswerDialogs(Sub() Button("bStart").PerformClick())
        Assert.Equal({"Save"}, Seen)
        Assert.Equal(".Zip", Path.GetExtension(Directory.GetFiles(Destination).Single))
    End Sub

    <Fact>
    Sub Settings_MailServerAndLoginAsTheSchedulerReadsThem()
        Editor.Fill(New Dir(Root))
        WorkDialogs(Of Form)(Sub() Button("bSettings").PerformClick(),
                             Sub(D)
                                 D.Controls("SMTP").Text = "localhost"
                                 D.Controls("SenderAddress").Text = "scheduler@localhost"
                                 D.Controls("UserId").Text = "scheduler"
                                 D.Controls("Password").Text = "secret"
                                 D.DialogResult = DialogResult.OK
                             End Sub)
        Dim Settings = New SchedulingMaster().Settings
        Assert.Equal("localhost", Settings.SMTP)
        Assert.Equal("scheduler", Settings.UserId)
        Assert.True(Settings.HasEmailSettings)
        Assert.DoesNotContain("secret", IO.File.ReadAllText(SettingsFile))
    End Sub

    <Fact>
    Sub LogsAndProgramFolder_OpenWithTheDesktopsOpener()
        ' xdg-open of this test writes what it was asked to open
        Dim Bin = NewTempDir("opener"), Opened = Path.Combine(Root, "opened")
        Environment.SetEnvironmentVariable("PATH", Bin & ":" & Environment.GetEnvironmentVariable("PATH"))
        IO.File.WriteAllText(Path.Combine(Bin, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$1"" >>""" & Opened & """" & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x " & Path.Combine(Bin, "xdg-open")) With {.UseShellExecute = False}).WaitForExit()
        Dim Log = cc.NorlaRix.Application.Directories.ExecutingDirectory.File("NorlaRix.Scheduler.Log")
        Log.Content = "log"
        Editor.Fill(New Dir(Root))
        Try
            Button("bProtocol").PerformClick()
            Button("bOpenDir").PerformClick()
            Dim Until = Now.AddSeconds(10)
            Do Until IO.File.Exists(Opened) AndAlso IO.File.ReadAllLines(Opened).Length = 2 OrElse Now > Until
                Threading.Thread.Sleep(100)
            Loop
            Assert.Equal({Log.FileInfo.FullName, cc.NorlaRix.Application.BinDir.DirectoryInfo.FullName}.OrderBy(Function(P) P), IO.File.ReadAllLines(Opened).OrderBy(Function(P) P))
        Finally
            Log.Delete()
        End Try
    End Sub

End Class
