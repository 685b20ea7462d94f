Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Scheduler
Imports Minute = cc.NorlaRix.Time.Minute

''' <summary>
''' 005, the scheduler: when a task is due (SchedulerTask.IsMature) and the service (ServiceClass on
''' 006's host) under mono-service.
''' </summary>
Public Class Scheduler005Tests

    Public Sub New()
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
    End Sub

    ''' <summary>A task's box as the task editor writes it: start time and execution rule.</summary>
    Private Shared Function TaskBox(Execution As String, StartTime As Date) As DataBox
        Dim Box As New DataBox("Task")
        Box.IntegerValue("Type") = TaskTypes.Executable
        Box.Value("Text") = "Task"
        Box.DateValue("StartTime") = StartTime
        Box.Value("Execution") = Execution
        Return Box
    End Function

    Private Shared Function Due(Box As DataBox, At As Date) As Boolean
        Return New SchedulerTask(Box).IsMature(New Minute(At))
    End Function

    <Fact>
    Sub Daily_EveryNDaysFromTheStartDay_AtTheStartMinuteOnly()
        Dim Box = TaskBox("Daily", #2024-03-01 10:00#)
        Box.Box("Daily").Value("Days") = "Every"
        Box.Box("Daily").IntegerValue("Every") = 3
        Assert.True(Due(Box, #2024-03-01 10:00#))
        Assert.False(Due(Box, #2024-03-02 10:00#))
        Assert.True(Due(Box, #2024-03-04 10:00#))
        Assert.False(Due(Box, #2024-03-04 10:01#))
        Assert.False(Due(Box, #2024-03-04 11:00#))
        ' Not before the day the daily rule starts
        Box.Box("Daily").DateValue("StartDate") = #2024-03-05#
        Assert.False(Due(Box, #2024-03-04 10:00#))
        Assert.True(Due(Box, #2024-03-07 10:00#))
    End Sub

    <Fact>
    Sub Daily_WorkdaysSkipTheWeekend()
        Dim Box = TaskBox("Daily", #2024-03-01 07:30#)
        Box.Box("Daily").Value("Days") = "Workdays"
        ' Friday 1 March 2024, the weekend, Monday
        Assert.True(Due(Box, #2024-03-01 07:30#))
        Assert.False(Due(Box, #2024-03-02 07:30#))
        Assert.False(Due(Box, #2024-03-03 07:30#))
        Assert.True(Due(Box, #2024-03-04 07:30#))
    End Sub

    <Fact>
    Sub Daily_RepeatEveryNMinutesFromTheStartOfToday()
        Dim Box = TaskBox("Daily", Today.AddHours(9).AddMinutes(10))
        Box.Box("Daily").Value("Days") = "Every"
        Box.Box("Daily").IntegerValue("Every") = 1
        Box.Box("Daily").IntegerValue("RepeatMins") = 15
        Assert.True(Due(Box, Today.AddHours(9).AddMinutes(10)))
        Assert.False(Due(Box, Today.AddHours(9)))
        ' Repeats fall on the quarter hours after the start
        Assert.True(Due(Box, Today.AddHours(9).AddMinutes(15)))
        Assert.False(Due(Box, Today.AddHours(9).AddMinutes(20)))
        Assert.True(Due(Box, Today.AddHours(13).AddMinutes(45)))
    End Sub

    <Fact>
    Sub NotTwiceInAPeriod_TheRunsTimeIsReadWhereTheRunWritesIt()
        Dim Box = TaskBox("Daily", #2024-03-01 10:00#)
        Box.Box("Daily").Value("Days") = "Every"
        Box.Box("Daily").IntegerValue("Every") = 1
        ' ServiceClass writes the time of a run into the task's execution box
        Dim Task As New SchedulerTask(Box)
        Task.ExecutionBox.DateValue("LastExecutionTime") = #2024-03-04 10:00#
        Assert.False(Due(Box, #2024-03-04 10:00#))
        Assert.True(Due(Box, #2024-03-05 10:00#))
        ' A run later in the day than the start time (run by hand) makes the day's run done
        Task.ExecutionBox.DateValue("LastExecutionTime") = #2024-03-05 08:00#
        Assert.True(Due(Box, #2024-03-05 10:00#))
        Task.ExecutionBox.DateValue("LastExecutionTime") = #2024-03-05 10:20#
        Assert.False(Due(Box, #2024-03-05 10:00#))
        ' A running task is never due
        Dim Running As New SchedulerTask(Box) With {.InExecution = True}
        Assert.False(Running.IsMature(New Minute(#2024-03-06 10:00#)))
    End Sub

    <Fact>
    Sub Weekly_OnTheListedWeekdays_EveryNWeeks()
        Dim Box = TaskBox("Weekly", #2024-03-04 18:00#)
        ' Monday and Friday (DayOfWeek 1 and 5), every second week
        Box.Box("Weekly").Value("Days") = "15"
        Box.Box("Weekly").IntegerValue("Every") = 2
        Assert.True(Due(Box, #2024-03-04 18:00#))
        Assert.False(Due(Box, #2024-03-05 18:00#))
        Box.Box("Weekly").DateValue("LastExecutionTime") = #2024-03-04 18:00#
        ' The week of the last run, the week after, two weeks after
        Assert.True(Due(Box, #2024-03-08 18:00#))
        Assert.False(Due(Box, #2024-03-11 18:00#))
        Assert.False(Due(Box, #2024-03-15 18:00#))
        Assert.True(Due(Box, #2024-03-18 18:00#))
        Assert.True(Due(Box, #2024-03-22 18:00#))
    End Sub

    <Fact>
    Sub Monthly_OnADayOfTheListedMonths()
        Dim Box = TaskBox("Monthly", #2024-01-15 06:00#)
        Box.Box("Monthly").Value("Months") = "01,04,07,10"
        Box.Box("Monthly").IntegerValue("On") = 1
        Box.Box("Monthly").IntegerValue("Every") = 15
        Assert.True(Due(Box, #2024-04-15 06:00#))
        Assert.False(Due(Box, #2024-05-15 06:00#))
        Assert.False(Due(Box, #2024-04-16 06:00#))
    End Sub

    <Fact>
    Sub Monthly_TheNthWeekday_AndTheLastOne()
        Dim Box = TaskBox("Monthly", #2024-01-01 06:00#)
        Box.Box("Monthly").Value("Months") = "01,02,03,04,05,06,07,08,09,10,11,12"
        Box.Box("Monthly").IntegerValue("On") = 2
        ' The second Tuesday (Week counts from 0)
        Box.Box("Monthly").IntegerValue("Day") = DayOfWeek.Tuesday
        Box.Box("Monthly").IntegerValue("Week") = 1
        Assert.True(Due(Box, #2024-04-09 06:00#))
        Assert.False(Due(Box, #2024-04-02 06:00#))
        Assert.False(Due(Box, #2024-04-10 06:00#))
        ' The fifth Monday means the last one: April 2024 has five, February four
        Box.Box("Monthly").IntegerValue("Day") = DayOfWeek.Monday
        Box.Box("Monthly").IntegerValue("Week") = 4
        Assert.True(Due(Box, #2024-04-29 06:00#))
        Assert.False(Due(Box, #2024-04-22 06:00#))
        Assert.True(Due(Box, #2024-02-26 06:00#))
        Assert.False(Due(Box, #2024-02-19 06:00#))
    End Sub

    <Fact>
    Sub Monthly_TheLastDayOfTheMonth()
        Dim Box = TaskBox("Monthly", #2024-01-31 23:00#)
        Box.Box("Monthly").Value("Months") = "02,04,12"
        Box.Box("Monthly").IntegerValue("On") = 3
        Assert.True(Due(Box, #2024-02-29 23:00#))
        Assert.False(Due(Box, #2024-02-28 23:00#))
        Assert.True(Due(Box, #2023-02-28 23:00#))
        Assert.True(Due(Box, #2024-04-30 23:00#))
        Assert.True(Due(Box, #2024-12-31 23:00#))
        Assert.False(Due(Box, #2024-03-31 23:00#))
    End Sub

    <Fact>
    Sub Weekly_WithoutAnIntervalIsNotDueAgain()
        Dim Box = TaskBox("Weekly", #2024-03-04 18:00#)
        Box.Box("Weekly").Value("Days") = "1"
        Box.Box("Weekly").DateValue("LastExecutionTime") = #2024-03-04 18:00#
        Assert.False(Due(Box, #2024-03-11 18:00#))
    End Sub

    <Fact>
    Sub Monthly_MonthsWithoutSeparatorsMatchOnlyWholeMonths()
        Dim Box = TaskBox("Monthly", #2024-01-15 06:00#)
        ' January and December hold "11" across the two
        Box.Box("Monthly").Value("Months") = "0112"
        Box.Box("Monthly").IntegerValue("On") = 1
        Box.Box("Monthly").IntegerValue("Every") = 15
        Assert.True(Due(Box, #2024-12-15 06:00#))
        Assert.False(Due(Box, #2024-11-15 06:00#))
    End Sub

    <Fact>
    Sub ServiceEditor_ShowsTheStateAndStartsAndStopsTheServiceThroughTheStandIn()
        ' Installed as the service's installer names it (a suffix keeps concurrent test runs apart):
        ' its image in the registry that the service-control stand-in reads
        Dim Name = New cc.NorlaRix.Win.WinService.Scheduler.Info().ServiceName & "-" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim Key = cc.NorlaRix.Remoting.ServiceController.ServicesKey & "\" & Name
        Using K = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(Key)
            K.SetValue("ImagePath", Path.Combine(Bin, "NorlaRix.Scheduler.exe"))
        End Using
        Dim Start = LogLength()
        Try
            Using F As New Form
                Dim Editor As New cc.NorlaRix.Win.WinService.ServiceEditor
                F.Controls.Add(Editor)
                F.Show()
                Editor.LanguageId = "EN"
                Editor.Fill(Name)
                Dim Label = Editor.Controls.Find("Label1", True).Single
                Assert.Equal(cc.NorlaRix.Win.WinService.ServiceStates.Stopped, Editor.ServiceStatus)
                Assert.EndsWith("stopped", Label.Text)

                Assert.Equal(cc.NorlaRix.Win.WinService.ServiceStates.Running, Editor.StartService())
                Assert.EndsWith("running", Label.Text)
                Assert.True(WaitUntil(Function() LogFrom(Start).Contains("Scheduler Service started"), 20))

                Assert.Equal(cc.NorlaRix.Win.WinService.ServiceStates.Stopped, Editor.StopService())
                Assert.EndsWith("stopped", Label.Text)
                Assert.True(WaitUntil(Function() LogFrom(Start).Contains("Scheduler Service stopped"), 20))
            End Using
        Finally
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(Key, False)
        End Try
    End Sub

End Class

''' <summary>
''' 005's service as it runs under mono-service, in a process with no display: check.sh runs a class named
''' ...NoDisplayTests without Xvfb.
''' </summary>
Public Class Scheduler005NoDisplayTests

    <Fact>
    Sub Service_UnderMonoService_StartsLogsIdlesWithoutLicence_StopsOnItsLockFile()
        ' The service's start (WinService.Main) sets placeholder keys: the licence check refuses and the
        ' service idles with no tasks.
        Dim LockFile = Path.Combine(NewTempDir("scheduler005"), "scheduler.lock")
        Dim Start = LogLength()
        Using P = Process.Start(New ProcessStartInfo("mono-service", "-l:" & LockFile & " -d:" & Bin & " NorlaRix.Scheduler.exe") With {.UseShellExecute = False})
            P.WaitForExit()
        End Using
        Assert.True(WaitUntil(Function() IO.File.Exists(LockFile) AndAlso LogFrom(Start).Contains("Scheduler Service started"), 30))
        Dim Pid = CInt(IO.File.ReadAllText(LockFile).Trim)
        Assert.True(Directory.Exists("/proc/" & Pid))
        Using Kill = Process.Start(New ProcessStartInfo("kill", "-TERM " & Pid) With {.UseShellExecute = False})
            Kill.WaitForExit()
        End Using
        Assert.True(WaitUntil(Function() Not Directory.Exists("/proc/" & Pid), 30))
        Assert.False(IO.File.Exists(LockFile))
        Assert.Contains("Scheduler Service stopped", LogFrom(Start))
    End Sub

    <Fact>
    Sub Service_BehindTheCheck_RunsTheDueProgramAndBackupAtTheirMinute_MailsThem_ClosesTheProgramAfterAppClose()
        Dim Root = NewTempDir("scheduler005")
        LicensedScheduler(Root)
        Dim User = "u" & Guid.NewGuid.ToString("N").Substring(0, 10)
        ' Two programs that write their arguments and process id, then wait
        For Each Name In {"program", "inactive"}
            IO.File.WriteAllText(Path.Combine(Root, Name & ".sh"), "#!/bin/sh" & vbLf & "echo $$ ""$@"" > " & Path.Combine(Root, Name & ".txt") & vbLf & "exec sleep 600" & vbLf)
            Process.Start(New ProcessStartInfo("chmod", "+x " & Path.Combine(Root, Name & ".sh")) With {.UseShellExecute = False}).WaitForExit()
        Next
        Directory.CreateDirectory(Path.Combine(Root, "source"))
        IO.File.WriteAllText(Path.Combine(Root, "source", "a.txt"), "alpha")
        ' The settings file of the service's folder, which concurrent test runs share: they take turns
        Dim SettingsFile = Path.Combine(Bin, "NorlaRix.Scheduler.Settings.Xml")
        Using Turn = TakeTurn(SettingsFile & ".turn")
            ' The settings file where the service reads it, as the editor writes it: the mail account and
            ' three tasks due at the next minute, the second one not active, the third a backup of "source"
            ' zipped into "dest"
            If Now.Second > 50 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
            Dim StartTime = Now.Date.AddHours(Now.Hour).AddMinutes(Now.Minute + 1)
            Dim Settings As New DataBox("Settings", SettingsFile)
            Settings.TextValue("SMTP") = "127.0.0.1"
            Settings.TextValue("SenderAddress") = "scheduler@localhost"
            Settings.CryptedValue("UserId", Guid.Empty.ToString) = User
            Settings.CryptedValue("Password", Guid.Empty.ToString) = "test123"
            For Each Name In {"program", "inactive", "backup"}
                Dim Task = Settings.Box("Tasks").Box(Name)
                Task.IntegerValue("Type") = If(Name = "backup", TaskTypes.Backup, TaskTypes.Executable)
                Task.Value("Text") = Name & " task"
                Task.BooleanValue("Active") = (Name <> "inactive")
                Task.Value("File") = Path.Combine(Root, Name & ".sh")
                Task.Value("Args") = "first,second"
                Task.Value("Dir") = Root
                Task.DateValue("StartTime") = StartTime
                Task.Value("Execution") = "Daily"
                Task.Box("Daily").Value("Days") = "Every"
                Task.Box("Daily").IntegerValue("Every") = 1
                Task.IntegerValue("AppClose") = 1
                Task.Value("EmailsTo") = User & "@localhost"
            Next
            Dim Folder = Settings.Box("Tasks").Box("backup").Box("BackupDirs").Box("Dir1")
            Folder.Value("SourceDir") = Path.Combine(Root, "source")
            Folder.Value("DestinationDir") = Path.Combine(Root, "dest")
            Folder.BooleanValue("ZipFiles") = True
            Folder.BooleanValue("CopyToDir") = True
            Folder.Value("FilePattern") = "*.*"
            Settings.SaveToFile()

            Dim Start = LogLength()
            Dim Service As New cc.NorlaRix.Win.WinService.Scheduler.ServiceClass
            Try
                Service.OnStart(Nothing)
                ' The local SMTP server's port, given to the service's mail master as Mail012Tests does
                Dim Field = Function(Name As String) GetType(cc.NorlaRix.Win.WinService.Scheduler.ServiceClass).GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Service)
                Assert.True(WaitUntil(Function() Field("_Timer") IsNot Nothing, 30))
                CType(Field("Master"), SchedulingMaster).MailMaster.SmtpClient.Port = 2525

                Dim Ran = Path.Combine(Root, "program.txt")
                Assert.True(WaitUntil(Function() IO.File.Exists(Ran), 90), LogFrom(Start))
                Threading.Thread.Sleep(500)
                Dim Words = IO.File.ReadAllText(Ran).Split({" "c, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Assert.Equal({"first", "second"}, Words.Skip(1))
                Assert.False(IO.File.Exists(Path.Combine(Root, "inactive.txt")))
                ' The results, mailed through the local SMTP server once each task is done (the two tasks log at
                ' the same moment, and the log drops a line that it can't write then)
                Dim Mail As New cc.NorlaRix.Remoting.Mail.MailMaster("127.0.0.1", User, "test123")
                Mail.Pop3Clients.Add(New cc.NorlaRix.Remoting.Mail.Pop3Client("127.0.0.1", 1110, False, User, "test123"))
                Dim Mails As cc.NorlaRix.Remoting.Mail.EmailCollection = Nothing
                Assert.True(WaitUntil(Function()
                                          Mails = Mail.GetEmails
                                          Return Mails.Count > 1
                                      End Function, 60), LogFrom(Start))
                For Each Name In {"program", "backup"}
                    Dim Sent = Mails.Cast(Of cc.NorlaRix.Remoting.Mail.Email).Single(Function(M) M.Body.Contains("Task: " & Name & " task"))
                    Assert.Equal("Test Firm - Task successfully executed", Sent.Subject)
                Next
                Mail.Dispose()
                ' The backup: the folder zipped into the destination
                Dim Zip = Directory.GetFiles(Path.Combine(Root, "dest"), "*", SearchOption.AllDirectories).Single
                Using Archive As New IO.Compression.ZipArchive(IO.File.OpenRead(Zip))
                    Assert.Contains("a.txt", Archive.Entries.Select(Function(E) E.Name))
                End Using
                ' The run's time, where the task reads it again (saved before its mail went)
                Dim Saved As New DataBox("Settings", SettingsFile)
                Assert.Equal(StartTime, Saved.Box("Tasks").Box("program").Box("Daily").DateValue("LastExecutionTime"))
                ' Closed after AppClose minutes, at the service's check of a later minute
                Dim Pid = Words(0)
                Assert.True(Directory.Exists("/proc/" & Pid))
                Assert.True(WaitUntil(Function() Not Directory.Exists("/proc/" & Pid), 150), LogFrom(Start))
                Assert.Contains("Executable Task killed successfully", LogFrom(Start))
                ' Not run again in the same day
                Threading.Thread.Sleep(1000)
                Assert.Equal(Pid, IO.File.ReadAllText(Ran).Split(" "c)(0))
            Finally
                Service.OnStop()
                IO.File.Delete(SettingsFile)
            End Try
        End Using
    End Sub

End Class

''' <summary>
''' The scheduler behind its licence checks, set up in the test's own code: the developer keys of the
''' core, the backup and the licensing client, and a registration saved into a temporary licence folder
''' the way the registration wizard saves it (a registered installation is active).
''' </summary>
Module SchedulerLicence

    Function LicensedScheduler(BaseDir As String) As SchedulingMaster
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Backup.Licenser).LicenseKey = "JALMETO.Backup.Developer"
        Dim Master As New SchedulingMaster
        Master.SecurityMaster.Login()
        ' LicensingMaster sets the placeholder key of the licensing client; the test's key follows it
        Dim Licensing = Master.LicensingMaster
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.License.Licenser).LicenseKey = "00000000-0000-0000-0000-000000000000"
        cc.NorlaRix.License.LicenseMaster.BaseDir = New Dir(BaseDir)
        Dim Server = Licensing.Licenser.Server
        Server.LicensingData = New cc.NorlaRix.License.Server.LicensingFileData With {
            .Customer = New cc.NorlaRix.License.Server.CustomerData With {.Name = "Test Firm"}}
        Assert.True(Licensing.IsActive("Customer", "K-K-C-C-k-k-c-c"))
        Return Master
    End Function

    ''' <summary>A file held open while a test uses something that concurrent test runs share.</summary>
    Function TakeTurn(TurnFile As String) As FileStream
        Dim Limit = Now.AddMinutes(5)
        Do
            Try
                Return New FileStream(TurnFile, FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose)
            Catch ex As IOException When Now < Limit
                If IO.File.GetLastWriteTime(TurnFile) < Now.AddMinutes(-5) Then IO.File.Delete(TurnFile)
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Function

    ''' <summary>The folder of the core's assembly: the service's ExecutingDirectory (settings, log).</summary>
    Friend ReadOnly Bin As String = Path.GetDirectoryName(GetType(cc.NorlaRix.Application).Assembly.Location)

    Function LogFrom(Start As Long) As String
        Dim Text = LogText()
        Return Text.Substring(CInt(Math.Min(Start, Text.Length)))
    End Function

    Function LogLength() As Long
        Return LogText().Length
    End Function

    ''' <summary>The service's log, read open for its writes: a line it can't append while the test reads is lost.</summary>
    Function LogText() As String
        Dim Log = Path.Combine(Bin, "NorlaRix.Scheduler.Log")
        If Not IO.File.Exists(Log) Then Return ""
        Using Reader As New StreamReader(New FileStream(Log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return Reader.ReadToEnd
        End Using
    End Function

    Function WaitUntil(Condition As Func(Of Boolean), Seconds As Integer) As Boolean
        Dim Limit = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Limit Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function

End Module
