Imports System.IO
Imports cc.NorlaRix.Win.Runner.Settings
Imports cc.NorlaRix.Services.WinService
Imports cc.NorlaRix.Scheduler

Namespace Win.WinService.Scheduler
  ''' <summary>
  ''' Runs the scheduled tasks defined in the settings XML. A timer ticks once a minute, aligned to
  ''' the minute boundary. Each tick reloads the settings if the file changed, kills executables
  ''' whose close time has passed, and starts each due task on its own thread. Each run can end with
  ''' an email notification.
  ''' </summary>
  Public Class ServiceClass
    Implements IServiceClass

    ''' <summary>
    ''' Created in Fill. It supplies licensing, backup, mail and sender settings, so every other
    ''' member assumes Fill has already run.
    ''' </summary>
    Private Master As SchedulingMaster
    ''' <summary>
    ''' Set in Fill before the first MainBox call. It decides whether MainBox loads the settings
    ''' file or makes an empty in-memory box.
    ''' </summary>
    Private IsLicensed As Boolean
    ''' <summary>
    ''' Used by DoExecutable to read the task's Password as a SecureString.
    ''' </summary>
    Private CryptKey As String = "YOUR_CRYPT_KEY"
    ''' <summary>
    ''' Declared WithEvents so that Timer_Elapsed handles its ticks. Fill creates it, OnStop closes
    ''' it.
    ''' </summary>
    Private WithEvents Timer As Timers.Timer
    Private LogFile As Data.LogFile
    Private TimerMins As Integer = 1
    Private mMainBox As Data.DataBox
    ''' <summary>
    ''' Last-write time of the settings file when it was loaded. CheckMainBox compares the file's
    ''' current time against it to detect edits.
    ''' </summary>
    Private BoxTime As Date
    ''' <summary>
    ''' Gates the L debug trace.
    ''' </summary>
    Private DebugStart As Boolean
    Private Structure CloseApp
      Public Process As Process
      Public CloseTime As Date
    End Structure

    ''' <summary>
    ''' Active tasks built by Fill and walked on every tick. ClearTasks trims it to the executables
    ''' still waiting to be closed.
    ''' </summary>
    Private Tasks As New List(Of SchedulerTask)
    Private mCloseApps As List(Of CloseApp)

    ''' <summary>
    ''' Lazily creates and caches the settings box. When licensed, it loads the XML beside the
    ''' executable, records its file time and hands the box to Master. Otherwise it makes an empty
    ''' box named Settings with no file behind it.
    ''' </summary>
    Private Function MainBox() As Data.DataBox
      If mMainBox Is Nothing Then
        If IsLicensed Then
          mMainBox = New Data.DataBox("Settings", Application.Directories.ExecutingDirectory.FileDir & "NorlaRix.Scheduler.Settings.Xml")
          BoxTime = mMainBox.File.LastTime
          Master.mBox = mMainBox
        Else
          mMainBox = New Data.DataBox("Settings")

        End If
      End If
      Return mMainBox
    End Function
    ''' <summary>
    ''' Runs at the start of every tick. The cache must be cleared before Fill so that Fill's
    ''' MainBox call rereads the changed file instead of returning the stale box.
    ''' </summary>
    Private Sub CheckMainBox()
      If Not MainBox.File.LastTime = BoxTime Then
        Log("Refresh Configation file")
        mMainBox = Nothing
        ClearTasks()
        Fill()
      End If
    End Sub

    ''' <summary>
    ''' Drops all tasks except executables that are running with a pending close time. Those stay so
    ''' CheckForClose can still kill them after a reload. They are marked InExecution so ExecuteTask
    ''' never starts them again. The temporary list is needed because Tasks is cleared before they
    ''' are re-added.
    ''' </summary>
    Private Sub ClearTasks()
      Dim Exec As New List(Of SchedulerTask)
      For Each Task As SchedulerTask In Tasks
        If Task.Type = TaskTypes.Executable Then
          If Task.Process IsNot Nothing Then
            If Not Task.CloseTime.Equals(Date.MinValue) Then
              Task.InExecution = True
              Exec.Add(Task)
            End If
          End If
        End If
      Next
      Tasks.Clear()
      For Each Task As SchedulerTask In Exec
        Tasks.Add(Task)
      Next
      Exec.Clear()
    End Sub

    ''' <summary>
    ''' Fill runs on its own thread so the service control manager gets OnStart's return at once,
    ''' even if licensing or loading is slow.
    ''' </summary>
    Public Sub OnStart(ByVal args() As String) Implements IServiceClass.OnStart
      [Do].ExcludeMessages = True
      Dim s As New System.Threading.Thread(AddressOf Fill)
      s.Start()
    End Sub

    ''' <summary>
    ''' Closing the timer stops further ticks. Clearing Tasks forgets running processes without
    ''' killing them. The empty log line separates service sessions in the log file.
    ''' </summary>
    Public Sub OnStop() Implements IServiceClass.OnStop
      If Not Timer Is Nothing Then Timer.Close()

      Tasks.Clear()
      Log("Scheduler Service stopped")
      If LogFile IsNot Nothing Then
        LogFile.Log("")
      End If
    End Sub

    ''' <summary>
    ''' Writes only when DebugStart is True.
    ''' </summary>
    Friend Sub L(ByVal Text As String)
      If DebugStart Then Log(Text)
    End Sub
    Friend Sub Log(ByVal Text As String)
      Log(Text, "")
    End Sub
    ''' <summary>
    ''' Builds one semicolon-separated line, for example "short date; 14:05:09; Backup started;
    ''' Nightly". The date part follows the current culture. Messages logged before Fill opens
    ''' LogFile are dropped.
    ''' </summary>
    Friend Sub Log(ByVal Text As String, ByVal Value As String)
      Dim s As String = Now.ToShortDateString & "; " & Now.ToString("HH:mm:ss")
      s &= "; " & Text
      s &= "; " & Value
      If LogFile IsNot Nothing Then LogFile.Log(s)
    End Sub
    ''' <summary>
    ''' Performs startup in two guarded blocks. The first opens the log, creates Master and checks
    ''' the license, and exits early without a timer if the license is missing. Exceptions there are
    ''' swallowed, and the second block then still runs. The second block loads the active tasks and
    ''' starts the minute timer.
    ''' </summary>
    Private Sub Fill()
      Try
        License.Licenser(Of Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        [Do].ExcludeMessages = True
        LogFile = New Data.LogFile(Application.Directories.ExecutingDirectory.FileDir & "NorlaRix.Scheduler.Log", Data.LogFile.LogFileTypes.LogText)
        ' A log larger than 1 MiB (1,048,576 bytes) is deleted at each start, so it never grows
        ' without bound across restarts.
        If LogFile.Length > 1024 * 1024 Then LogFile.Delete()
        Application.LogFile = LogFile
        Log("Scheduler Service started")
        L("before master")
        ' Master must exist before the first MainBox call, because MainBox assigns Master.mBox.
        Me.Master = New SchedulingMaster
        ' Names the application as the task editor does (the backup's temp folder is named after it)
        Master.SecurityMaster.Login()
        L("before license")
        ' Must come before MainBox is first used, since MainBox caches whichever kind of box this
        ' flag selects.
        IsLicensed = Master.LicensingMaster.IsActive("Customer", "K-K-C-C-k-k-c-c")
        If Not IsLicensed Then
          Log("MISSING LICENSE for NorlaRix.Scheduler")
          Exit Sub
        End If
        L("after license")
      Catch ex As Exception
      End Try
      Try
        L("before tasks")
        Dim TasksBox As Data.DataBox = MainBox.Box("Tasks")
        ' Count converts to Boolean, so the loop is skipped only when there are zero task boxes.
        If TasksBox.Boxes.Count Then
          For Each taskbox As Data.DataBox In TasksBox.Boxes
            ' Inactive tasks are never added, so they are neither started nor checked for closing.
            If taskbox.BooleanValue("Active") Then
              Dim sc As New SchedulerTask(taskbox)
              Tasks.Add(sc)
            End If
          Next
        End If
        L("before timer")
        Me.Timer = New Timers.Timer
        With Timer
          .BeginInit()
          ' AutoReset is on, but Timer_Elapsed stops and restarts the timer on every tick, so the
          ' interval is recomputed each minute.
          .AutoReset = True
          .EndInit()
        End With
        StartTimer()
      Catch ex As Exception
      End Try
      L("after fill")
    End Sub

    Private Sub StartTimer()
      ' Aligns the next tick to the start of the following minute. At 14:05:37 the interval is (60
      ' - 37) * 1000 = 23000 ms, so it fires near 14:06:00. At second 0 it waits a full 60000 ms.
      Timer.Interval = (60 - Now.Second) * 1000
      Timer.Start()
    End Sub

    ''' <summary>
    ''' The timer stops first so a slow tick cannot overlap the next one. The current minute is
    ''' captured once and used for every task's IsMature check. All exceptions are swallowed so
    ''' StartTimer is always reached.
    ''' </summary>
    Private Sub Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer.Elapsed
      Timer.Stop()
      Try
        Dim t As New Time.Minute(Now)
        CheckMainBox()
        If Tasks.Count Then
          For Each Task As SchedulerTask In Tasks
            CheckForClose(Task)
            If Task.IsMature(t) Then
              ExecuteTask(Task)
            End If
          Next
        End If

      Catch ex As Exception
      End Try
      StartTimer()
    End Sub

    ''' <summary>
    ''' Acts only on tasks that have a process and a close time at or before now. Setting CloseTime
    ''' to Nothing yields Date.MinValue, which stops repeat checks. If Kill throws, CloseTime is
    ''' kept and the kill is retried on the next tick.
    ''' </summary>
    Private Sub CheckForClose(ByVal Task As SchedulerTask)
      Try
        If Not Task.Process Is Nothing AndAlso Not Task.CloseTime.Equals(Date.MinValue) AndAlso Task.CloseTime <= Now Then
          If Task.Process.HasExited Then
            Task.CloseTime = Nothing
          Else
            Try
              Log("Try to kill executable Task", Task.Text)
              Task.Process.Kill()
              Task.CloseTime = Nothing
              Log("Executable Task killed successfully", Task.Text)
            Catch ex As Exception
              Log("Exception on killing executable Task " & Task.Text, ex.Message)
            End Try
          End If
        End If
      Catch ex As Exception
      End Try
    End Sub
    ''' <summary>
    ''' A task already in execution is skipped. Otherwise it gets its own below-normal thread so the
    ''' tick is not held up. Backup tasks go to DoBackup and every other type goes to DoExecutable.
    ''' InExecution is set inside those threads, not here.
    ''' </summary>
    Private Sub ExecuteTask(ByVal Task As SchedulerTask)

      If Task.InExecution Then Exit Sub

      If Task.Type = TaskTypes.Backup Then
        Dim thr As New System.Threading.Thread(AddressOf DoBackup)
        thr.Priority = System.Threading.ThreadPriority.BelowNormal
        thr.Start(Task)
        Exit Sub
      Else
        Dim thr As New System.Threading.Thread(AddressOf DoExecutable)
        thr.Priority = System.Threading.ThreadPriority.BelowNormal
        thr.Start(Task)
      End If
    End Sub

    ''' <summary>
    ''' Sends mail only when sender settings exist and the task has recipients. An empty ErrMes
    ''' means success and selects the success subject. The subject is prefixed with the licensed
    ''' customer's name, and the variable subject then continues as the mail body.
    ''' </summary>
    Private Sub EmailNotification(ByVal Task As SchedulerTask, ByVal ErrMes As String)
      If Master.Settings.HasEmailSettings AndAlso Task.EmailsTo > "" Then
        Dim m As New Remoting.Mail.Email

        Dim Lang As cc.NorlaRix.Text.Texts.Languages = SchedulingMaster.Texts.Language("Service")
        Dim d As cc.NorlaRix.License.Server.LicensingFileData = Master.LicensingMaster.License
        Dim Company As String = d.Customer.Name

        Dim subject As String
        Try
          If ErrMes = "" Then
            subject = Lang.Get("T1", "Task successfully executed")
          Else
            subject = Lang.Get("E1", "Exception on executing the task")
          End If
          m.Subject = Company & " - " & subject
          subject &= vbCrLf & vbCrLf
          subject &= Lang.Get("Firm") & ": " & Company & vbCrLf
          subject &= Lang.Get("Time") & ": " & Now().ToString & vbCrLf
          subject &= "Task: " & Task.Text & vbCrLf
          If Task.Description > "" Then
            subject &= Lang.Get("Description") & ": " & Task.Description & vbCrLf
          End If
          subject &= "Type: " & Lang.Get(Task.Type.ToString, Task.Type.ToString) & vbCrLf
          If Not ErrMes = "" Then
            subject &= vbCrLf
            subject &= Lang.Get("Error", "Exception") & ": " & ErrMes
          End If
          m.Body = subject
          Try
            m.From = New System.Net.Mail.MailAddress(Master.Settings.SenderAddress)
          Catch ex As Exception
            Log("Unable to send Mail", "The FromAddress is false")
            Exit Sub
          End Try
          ' Recipients may be separated by line breaks, semicolons or commas. For example, two
          ' addresses split by ";" plus one on a new line become three entries. Blank entries and
          ' addresses that fail to parse are skipped silently.
          Dim ToText As String = Task.EmailsTo.Replace(vbCrLf, ",")
          ToText = ToText.Replace(";", ",")
          Dim MailAddresses() As String = ToText.Split(CChar(","))
          For Each a As String In MailAddresses
            If a.Trim > "" Then
              Try
                m.To.Add(New System.Net.Mail.MailAddress(a.Trim))
              Catch ex As Exception
              End Try
            End If
          Next
          ' If no recipient parsed, nothing is sent and only a log line records it.
          If m.To.Count Then
            If Not Master.MailMaster.Send(m) Then
              Log("Unable to send Mail", "The MailMaster returned false")
            End If
          Else
            Log("Unable to send Mail", "The ToAddresses are false")
          End If
        Catch ex As Exception
          Log("Unable to send Mail", ex.Message)
        End Try
        Lang = Nothing
      End If

    End Sub

    ''' <summary>
    ''' Takes Object because it is the entry point of a parameterized thread. The backup needs its
    ''' own "Backup" license. The notification email goes out in every case, including a missing
    ''' license, with ExceptionInfo carrying the reason.
    ''' </summary>
    Private Sub DoBackup(ByVal BackupTask As Object)
      Dim SchedulerTask As SchedulerTask = BackupTask
      Dim ExceptionInfo As String = ""
      If Master.LicensingMaster.IsActive("Backup") Then
        Dim BackupName As String = SchedulerTask.Box.Name
        Log("Backup started", SchedulerTask.Text)
        SchedulerTask.InExecution = True
        Try
          ' Captured before the backup runs, so the saved LastExecutionTime is the minute the run
          ' started, not when it finished.
          Dim T As New Time.Minute(Now)

          If Master.BackupMaster.Fill(Master.LicensingMaster.Licenser, SchedulerTask.Box, BackupName) Then
            SchedulerTask.LastExecutionTime = T
            ' Writes the time into the task's execution box and saves it, so the last run time
            ' survives a service restart.
            SchedulerTask.ExecutionBox.DateValue("LastExecutionTime") = SchedulerTask.LastExecutionTime.Time
            SchedulerTask.ExecutionBox.SaveToFile()
          Else
            ExceptionInfo = "BackupMaster returned false"
          End If
        Catch ex As Exception
          ExceptionInfo = ex.Message
        End Try

        SchedulerTask.InExecution = False
        Log("Backup ended", SchedulerTask.Text)
      Else
        ExceptionInfo = "MISSING LICENSE FOR NorlaRix.Backup"
        Log("MISSING LICENSE FOR NorlaRix.Backup", SchedulerTask.Text)
      End If
      EmailNotification(SchedulerTask, ExceptionInfo)
    End Sub

    Private Function CloseApps() As List(Of CloseApp)
      If mCloseApps Is Nothing Then mCloseApps = New List(Of CloseApp)
      Return mCloseApps
    End Function
    ''' <summary>
    ''' Launches the task's program if the file exists. Args are split on commas, the working
    ''' directory is optional, and the credentials come from the task box with the password
    ''' decrypted using CryptKey. InExecution is reset right after the launch, not when the process
    ''' exits. Every path ends in EmailNotification.
    ''' </summary>
    Private Sub DoExecutable(ByVal Task As SchedulerTask)
      Dim ExceptionInfo As String = ""
      Try
        Log("Starting executable Task", Task.Text)
        Dim f As New Data.File(Task.FileName)
        If f.Exists Then
          Task.InExecution = True

          Try
            Dim args() As String = Nothing
            If Task.Args > "" Then
              args = Task.Args.Split(CChar(","))
            End If
            Dim dir As Data.Dir = Nothing
            If Task.DirName > "" Then
              dir = New Data.Dir(Task.DirName)
            End If
            Dim T As New Time.Minute(Now)
            Dim UserId As String = Task.Box.Value("UserId")
            Dim Password As System.Security.SecureString = Task.Box.SecureValue("Password", CryptKey)
            Dim Domain As String = Task.Box.Value("Domain")
            ' AppClose is a limit in minutes. With 30, CloseTime becomes now plus 30 minutes, and
            ' CheckForClose kills the process on the first tick after that. With 0 or less, no
            ' close time is set.
            Dim c As Integer = Task.Box.IntegerValue("AppClose")
            If c > 0 Then

              Task.CloseTime = Now.AddMinutes(c)
            End If
            ' If Run returns Nothing, f.LastErr becomes the error. A close time already set is
            ' then ignored by CheckForClose, because Process is Nothing.
            Task.Process = f.Run(args, dir, UserId, Password, Domain, Task.RunAsAdmin)
            If Task.Process Is Nothing Then
              ExceptionInfo = f.LastErr
              Log("Error on Executable Task ", f.LastErr)
              Log("Error", f.LastErr)
            Else
              Task.LastExecutionTime = T
              Task.ExecutionBox.DateValue("LastExecutionTime") = Task.LastExecutionTime.Time
              Task.ExecutionBox.SaveToFile()
              Log("Executable Task successfully executed", Task.Text)
            End If

          Catch ex As Exception
            ExceptionInfo = ex.Message
            Log("Error on Executable Task ", ex.Message)
          End Try

          Task.InExecution = False
        Else
          ExceptionInfo = "File not found"
          Log("Error on", Task.Text)
          Log("Error", "File not found")
        End If
      Catch ex As Exception
        ExceptionInfo = "Internal Error on Executing Task: " & ex.Message
        Log("Internal Error on Executing Task ", ex.Message)
      End Try

      EmailNotification(Task, ExceptionInfo)
    End Sub

  End Class

End Namespace

Namespace Info
  ''' <summary>
  ''' RunInstaller(True) makes the installation tooling run this class. Of its event handlers, only
  ''' Committed does any work.
  ''' </summary>
  <System.ComponentModel.RunInstaller(True)> _
  Public Class CustomAction
    Inherits System.Configuration.Install.Installer
    Private LogFile As Data.LogFile
    Public Sub New()

    End Sub
    Private Sub Installer_AfterInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.AfterInstall
    End Sub
    Private Sub Installer_BeforeInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.BeforeInstall
    End Sub
    Private Sub Installer_Committing(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.Committing
    End Sub
    ''' <summary>
    ''' After commit, reads Name, Dir and Lang from the installer context. It grants the installing
    ''' user's groups full control of Dir, then writes SetupInfo.Xml under Net\Settings with install
    ''' details. [Step] records progress, so a failure message shows which stage failed. Errors
    ''' while writing the XML are swallowed.
    ''' </summary>
    Private Sub Installer_Committed(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.Committed
      License.Licenser(Of Data.Licenser).LicenseKey = "JALMETO.Data.Developer"

      Dim [Step] As Integer
      Try
        [Step] = 1
        Dim WinLanguage As String
        WinLanguage = cc.Country.Language.Current.LanguageISO
        Dim t As Collections.Specialized.StringDictionary = Context.Parameters
        Dim Name As String = t("Name").ToString
        [Step] = 2
        If t("Dir") > "" Then
          [Step] = 3
          Log("Dir", "Done")
          Dim i As New cc.NorlaRix.Data.Dir(t("Dir"))
          [Step] = 4
          Log("Dir", i.LongName)
          If i.Exists Then
            [Step] = 5
            Dim GrantPermission As Boolean = GrantDirectoryPermission(i)
            Try
              Dim If0 As Data.File = i.Dir("Net").Dir("Settings").File("SetupInfo.Xml")
              ' The setup info is written only when creating the settings folder returns True.
              If If0.Dir.Create Then
                Dim b As New Data.DataBox("SetupInfo", If0.LongName)
                b.TextValue("Time") = Now.ToString
                b.DateValue("Date") = Now
                b.TextValue("User") = My.User.Name
                b.TextValue("WinLanguage") = WinLanguage
                b.TextValue("SetupLanguage") = t("Lang")
                Dim f As Data.File = i.Dir("Net").File("NorlaRix.Scheduler.Editor.exe")
                ' Both values come from the editor executable's last write time, once as text and
                ' once as a date.
                b.TextValue("ExeTime") = f.LastTime
                b.DateValue("ExeDate") = f.LastTime

                b.SaveToFile()
              End If
            Catch ex As Exception
            End Try
          End If

        Else
          Log("Dir", "missing")
        End If
      Catch ex As Exception
        DoInstallerMes([Step], ex)
      End Try

    End Sub
    ''' <summary>
    ''' Has an empty body, so every Log call in this installer class has no effect.
    ''' </summary>
    Private Sub Log(ByVal Text As String, ByVal Value As String)
    End Sub
    ''' <summary>
    ''' Switches the domain's principal policy so CurrentPrincipal can be cast to WindowsPrincipal.
    ''' It then reads the folder's explicit and inherited rules as SIDs and adds a FullControl allow
    ''' rule for each SID the user belongs to. Returns True if at least one rule was added. Error
    ''' steps are offset by 10, so a failure at step 2 is reported as step 12.
    ''' </summary>
    Private Function GrantDirectoryPermission(ByVal Dir As cc.NorlaRix.Data.Dir) As Boolean
      Dim [Step] As Integer
      Try
        [Step] = 1
        Dim Domain As AppDomain = System.Threading.Thread.GetDomain()
        Domain.SetPrincipalPolicy(System.Security.Principal.PrincipalPolicy.WindowsPrincipal)
        Dim myPrincipal As System.Security.Principal.WindowsPrincipal = CType(System.Threading.Thread.CurrentPrincipal, System.Security.Principal.WindowsPrincipal)
        Log("Principal", myPrincipal.Identity.Name)

        [Step] = 2
        Dim myDS As System.Security.AccessControl.DirectorySecurity = System.IO.Directory.GetAccessControl(Dir.LongName)
        [Step] = 3
        Log("Folder", "")
        For Each ar As System.Security.AccessControl.FileSystemAccessRule In myDS.GetAccessRules(True, True, GetType(System.Security.Principal.SecurityIdentifier))
          [Step] = 4
          Log("Rule", ar.ToString)
          Dim sid As System.Security.Principal.SecurityIdentifier = ar.IdentityReference
          [Step] = 5
          If myPrincipal.IsInRole(sid) Then
            Log("IsInRole", "True")
            [Step] = 6
            Dir.AddDirectorySecurity(sid, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow)
            GrantDirectoryPermission = True
          Else
            Log("IsInRole", "no")
          End If
        Next
      Catch ex As Exception
        GrantDirectoryPermission = False
        DoInstallerMes([Step] + 10, ex)
      End Try

    End Function

    ''' <summary>
    ''' Shows the step number and a message explaining that write permission is required.
    ''' [To].Language picks one of the German, Italian and English texts.
    ''' </summary>
    Private Sub DoInstallerMes(ByVal S As Integer, ByVal Ex As Exception)
      Dim T As String
      T = [To].Language("Der Anwender muss Schreibrechte im Installationsverzeichnis haben um das Programm auszuführen", "L'utente deve avere diritti di scrittura nella cartella d'installazione per poter eseguire il programma ", "The user must have write permisstion in the installation folder in order to execute the programm")
      T &= vbCrLf & vbCrLf & [To].Language("Die Rechte konnten nicht automatisch während der Installation gesetzt werden", "Non era possibile settare i diritti in fase di installzione", "It was not possibile to set the permissions during install")
      [Do].Msg("Installer_Committed." & "Step " & S & vbCrLf & T, Ex)
    End Sub

  End Class
End Namespace
Namespace Win.WinService.Scheduler
  ''' <summary>
  ''' Provides fixed install settings: the LocalSystem account, with user name and password left
  ''' Nothing, and an automatic start type.
  ''' </summary>
  Public Class Info
    Implements IServiceInstallerInfo

    Public ReadOnly Property Account() As System.ServiceProcess.ServiceAccount Implements IServiceInstallerInfo.Account
      Get
        Return mAccount
      End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements IServiceInstallerInfo.DisplayName
      Get
        Return mDisplayName
      End Get
    End Property

    Public ReadOnly Property HelpText() As String Implements IServiceInstallerInfo.HelpText
      Get
        Return mHelpText
      End Get
    End Property

    Public ReadOnly Property PassWord() As String Implements IServiceInstallerInfo.PassWord
      Get
        Return mPassWord
      End Get
    End Property

    Public ReadOnly Property ServiceName() As String Implements IServiceInstallerInfo.ServiceName
      Get
        Return mServiceName
      End Get
    End Property

    Public ReadOnly Property StartType() As System.ServiceProcess.ServiceStartMode Implements IServiceInstallerInfo.StartType
      Get
        Return mStartType
      End Get
    End Property

    Public ReadOnly Property UserName() As String Implements IServiceInstallerInfo.UserName
      Get
        Return mUserName
      End Get
    End Property
    Private mAccount As System.ServiceProcess.ServiceAccount = ServiceProcess.ServiceAccount.LocalSystem
    Private mUserName As String = Nothing
    Private mPassWord As String = Nothing
    Private mDisplayName As String = "A NorlaRix Task Scheduler Service"
    Private mServiceName As String = "cc.NorlaRix.Win.WinService.Scheduler.WinService"
    Private mHelpText As String = "NorlaRix Task Scheduler"
    Private mStartType As ServiceProcess.ServiceStartMode = ServiceProcess.ServiceStartMode.Automatic

  End Class
  ''' <summary>
  ''' Passes a new Info to the base installer, which takes its service name, account and start type
  ''' from it.
  ''' </summary>
  Public Class TaskServiceInstaller
    Inherits ServiceInstaller
    Public Sub New()
      MyBase.New(New Info)

    End Sub
  End Class

End Namespace
