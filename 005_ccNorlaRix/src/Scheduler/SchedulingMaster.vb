' SchedulingMaster is the hub here: each helper (settings, data box, update, layout, backup, mail,
' security and licensing) is built on first access and the same instance is returned afterwards.
' Settings reads and writes the shared settings DataBox, so creating it also loads that box from
' BaseDir. LicenseMaster is built from LicensingMaster's licenser, and the first LicensingMaster
' call sets the static license keys before that object exists. SchedulerTask is filled from a task
' DataBox and answers IsMature by checking its run state and start minute. It then passes the
' monthly, weekly or daily rule to a helper that reads the check time from instance fields.
Imports cc.NorlaRix.License
Imports cc.NorlaRix.License.Server
Imports cc.NorlaRix.Data

Namespace Scheduler
Partial Public Class LicensingMaster
    Dim Url As String = "http://license.example/NorlaRix.LicenseService.asmx"
    Dim Application As ApplicationData
    Dim mLicenser As Design.Licenser
    Dim TcpInfo As ServiceClient.TcpLicenseServiceInfo
    Dim mLicense As LicensingFileData

    Sub New()
        InitApplication()
        TcpInfo.TcpPort = 0
        TcpInfo.TcpURL = ""
        TcpInfo.TcpTimeOut = 2
    End Sub

    ''' <summary>
    ''' Application.LicensingUrl is assigned before the Design.Licenser is constructed, because the
    ''' licenser receives Application when it is built; later calls return the cached instance
    ''' without touching Url again.
    ''' </summary>
    Function Licenser() As Design.Licenser
        If mLicenser Is Nothing Then
            Application.LicensingUrl = Url
            mLicenser = New Design.Licenser(Application)
        End If
        Return mLicenser
    End Function

    Function IsActive(ByVal ComponentId As String) As Boolean
        Return Licenser.IsActive(ComponentId)
    End Function

    Function IsActive(ByVal UserId As String, ByVal Password As String) As Boolean
        Return Licenser.IsActive("Customer", "YOUR-LICENSE-CLIENT-KEY", Application.Id)
    End Function

    ''' <summary>
    ''' The data is fetched from Licenser.Server only while the cached copy has an empty Id, so
    ''' after a fetch that fills Id every later call returns the cached copy.
    ''' </summary>
    Function License() As LicensingFileData
        If mLicense.Id = "" Then mLicense = Licenser.Server.LicensingData
        Return mLicense
    End Function

    Function StartUp(ByVal Image As Drawing.Image) As Boolean
        ' Only Empty (no known user) counts as a failed start-up. Every other licensing state returns True.
        If Licenser().StartUp("Customer", "YOUR-LICENSE-CLIENT-KEY") = LicensingStates.Empty Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Discards the cached license data held for License.
    ''' </summary>
    Sub Refresh()
        mLicense = Nothing
    End Sub
End Class

''' <summary>
''' Bound to one SchedulingMaster, whose AppId names the security file; the constructor and each
''' Login both run Fill.
''' </summary>
Public Class SecurityMaster
    Dim Master As SchedulingMaster
    Dim SicMaster As Master

    Friend Sub New(ByVal Master As SchedulingMaster)
        Me.Master = Master
        Fill()
    End Sub

    ''' <summary>
    ''' Returns True once Fill and the Master construction have completed.
    ''' </summary>
    Function Login() As Boolean
        Fill()
        SicMaster = New Master("Scheduler", "NorlaRix Scheduler")
        Return True
    End Function

    ''' <summary>
    ''' The file named AppId plus ".Security" in the executing directory gets a single space as
    ''' content when it is missing, so it exists afterwards; it is then given the description
    ''' Company.
    ''' </summary>
    Private Sub Fill()
        Dim File As File
        Dim Name As String
        Dim Company(0) As Data.File

        Name = Master.AppId & ".Security"
        File = Application.Directories.ExecutingDirectory.File(Name)
        If Not File.Exists Then File.Content = " "
        Company(0) = File
        Company(0).Description = "Company"
    End Sub
End Class

Public Class SchedulingMaster
    Private mSettings As Settings
    Private Shared mBaseDir As Dir
    Friend mBox As DataBox
    Friend BoxTime As DateTime
    Private mUpdateMaster As Remoting.Update.UpdateMaster
    Private mLayoutMaster As Control.LayoutMaster
    Private Backup As Backup.BackupMaster
    Private mMailMaster As Remoting.Mail.MailMaster
    Private mSecurityMaster As SecurityMaster
    Private mLicenseMaster As cc.NorlaRix.License.LicenseMaster
    Private LicenseDone As Boolean
    Private mLicensingMaster As LicensingMaster

    Public Event Licensing(ByVal sender As Object, ByVal e As LicenseEventArgs)

    ''' <summary>
    ''' Besides naming the update master, AppId names the security file used by SecurityMaster.
    ''' </summary>
    Public ReadOnly Property AppId() As String
        Get
            Return "Scheduler"
        End Get
    End Property

    Public ReadOnly Property Settings() As Settings
        Get
            If mSettings Is Nothing Then mSettings = New Settings(Me)
            Return mSettings
        End Get
    End Property

    ''' <summary>
    ''' Shared by all instances and defaulting to Application.BinDir; set it before the first Box or
    ''' Texts access, because both capture the directory when they are built.
    ''' </summary>
    Public Shared Property BaseDir() As Dir
        Get
            If mBaseDir Is Nothing Then mBaseDir = Application.BinDir
            Return mBaseDir
        End Get
        Set(ByVal Value As Dir)
            mBaseDir = Value
        End Set
    End Property

    Function Box() As DataBox
        If mBox Is Nothing Then
            ' The settings file path is fixed at the first call; BoxTime keeps the file's last
            ' time as it was when the box was loaded.
            mBox = New DataBox("Settings", BaseDir.FileDir & "NorlaRix.Scheduler.Settings.Xml")
            BoxTime = mBox.File.LastTime
        End If
        Return mBox
    End Function

    Function UpdateMaster() As Remoting.Update.UpdateMaster
        If mUpdateMaster Is Nothing Then mUpdateMaster = New Remoting.Update.UpdateMaster(AppId, "100101-4/7")
        Return mUpdateMaster
    End Function

    Public ReadOnly Property Language() As cc.Country.Language.LanguageIds
        Get
            Return Application.LanguageId
        End Get
    End Property

    Public ReadOnly Property LayoutMaster() As Control.LayoutMaster
        Get
            If mLayoutMaster Is Nothing Then mLayoutMaster = New Control.LayoutMaster("Software\NorlaRix\Scheduler")
            Return mLayoutMaster
        End Get
    End Property

    Public ReadOnly Property BackupMaster() As Backup.BackupMaster
        Get
            If Backup Is Nothing Then Backup = New Backup.BackupMaster()
            Return Backup
        End Get
    End Property

    Function MailMaster() As cc.NorlaRix.Remoting.Mail.MailMaster
        ' SMTP, UserId and Password are read from Settings only when the MailMaster is first
        ' built; changing Settings afterwards does not reach the cached instance.
        If mMailMaster Is Nothing Then mMailMaster = New cc.NorlaRix.Remoting.Mail.MailMaster(Settings.SMTP, Settings.UserId, Settings.Password)
        Return mMailMaster
    End Function

    Function SecurityMaster() As SecurityMaster
        If mSecurityMaster Is Nothing Then mSecurityMaster = New SecurityMaster(Me)
        Return mSecurityMaster
    End Function

    Public ReadOnly Property LicenseMaster() As LicenseMaster
        Get
            ' Reading this also creates LicensingMaster, and with it sets the static license keys,
            ' if that has not happened yet.
            If mLicenseMaster Is Nothing Then mLicenseMaster = New LicenseMaster(LicensingMaster.Licenser)
            Return mLicenseMaster
        End Get
    End Property

    Function LicensingMaster() As LicensingMaster
        If mLicensingMaster Is Nothing Then
            ' The static keys are assigned only on the first call and before LicensingMaster's
            ' constructor runs, so the new instance starts with them in place.
            Data.Licenser.LicenseKey = "JALMETO.Data.Developer"
            License.Licenser.LicenseKey = "YOUR-LICENSE-KEY"
            mLicensingMaster = New LicensingMaster()
        End If
        Return mLicensingMaster
    End Function

    Public Shared Property Texts() As cc.NorlaRix.Text.Texts.TextConsumer
        Get
            ' A consumer built here reads its texts from BaseDir; one assigned through the setter
            ' keeps its own provider directory and only gets its AssemblyName set.
            If mTexts Is Nothing Then
                mTexts = New Text.Texts.TextConsumer("NorlaRix.Scheduler")
                mTexts.Provider.Dir = BaseDir
            End If
            Return mTexts
        End Get
        Set(ByVal Value As Text.Texts.TextConsumer)
            mTexts = Value
            mTexts.AssemblyName = "NorlaRix.Scheduler"
        End Set
    End Property
    Private Shared mTexts As Text.Texts.TextConsumer
End Class

''' <summary>
''' Every property goes straight to the DataBox and nothing is cached here; taking Master.Box in the
''' constructor loads the settings file if it is not loaded yet.
''' </summary>
Public Class Settings
    Private Master As SchedulingMaster
    Private Box As DataBox
    Private CryptKey As String

    Public Sub New(ByVal Master As SchedulingMaster)
        Me.Master = Master
        Me.Box = Master.Box
        ' The same CryptKey is used both when UserId and Password are written and when they are
        ' read.
        Me.CryptKey = New Guid("{00000000-0000-0000-0000-000000000000}").ToString
    End Sub

    Public Property WebService() As String
        Get
            Return Box.TextValue("WebService")
        End Get
        Set(ByVal Value As String)
            Box.TextValue("WebService") = Value
        End Set
    End Property

    Public ReadOnly Property HasEmailSettings() As Boolean
        Get
            ' A non-empty string compares greater than "", so this is True only when SMTP,
            ' SenderAddress and UserId all hold text, and Password is not checked. And evaluates
            ' all three, so UserId is always decrypted. Example: SMTP "mail.host", SenderAddress
            ' "" and UserId "bob" give False.
            Return (SMTP > "" And SenderAddress > "" And UserId > "")
        End Get
    End Property

    Public Property SMTP() As String
        Get
            Return Box.TextValue("SMTP")
        End Get
        Set(ByVal Value As String)
            Box.TextValue("SMTP") = Value
        End Set
    End Property

    Public Property SenderAddress() As String
        Get
            Return Box.TextValue("SenderAddress")
        End Get
        Set(ByVal Value As String)
            Box.TextValue("SenderAddress") = Value
        End Set
    End Property

    ' The email account used by remoting senders 
    Public Property UserId() As String
        Get
            Return Box.CryptedValue("UserId", CryptKey)
        End Get
        Set(ByVal Value As String)
            Box.CryptedValue("UserId", CryptKey) = Value
        End Set
    End Property

    ' The email account used by remoting senders 
    Friend Property Password() As String
        Get
            Return Box.CryptedValue("Password", CryptKey)
        End Get
        Set(ByVal Value As String)
            Box.CryptedValue("Password", CryptKey) = Value
        End Set
    End Property
End Class

''' <summary>
''' Process, InExecution and CloseTime are not read from the box and are left for callers to set;
''' while InExecution is True, IsMature returns False.
''' </summary>
Public Class SchedulerTask
    Public [Type] As TaskTypes
    Public Text As String
    Public Description As String
    Public EmailsTo As String
    Public FileName As String
    Public Args As String
    Public DirName As String
    Public StartTime As Time.Minute
    Public Execution As String
    Public ExecutionBox As DataBox
    Public LastExecutionTime As Time.Minute
    Public Process As Process
    Public InExecution As Boolean
    Public RunAsAdmin As Boolean
    Public CloseTime As Date
    Public RepeatMins As Integer
    Public Box As DataBox

    Sub New()

    End Sub

    Sub New(ByVal Box As Data.DataBox)
        With Me
            .Type = CType(Box.IntegerValue("Type"), TaskTypes)
            .Text = Box.Value("Text")
            .Description = Box.Value("Description")
            .EmailsTo = Box.Value("EmailsTo")
            .FileName = Box.Value("File")
            .Args = Box.Value("Args")
            .DirName = Box.Value("Dir")
            .StartTime = New Time.Minute(Box.DateValue("StartTime"))

            .Execution = Box.Value("Execution")
            ' Execution selects the sub-box holding the schedule rules; any other text leaves
            ' ExecutionBox Nothing, LastExecutionTime is then read from the task box, and
            ' IsTaskMature finds no matching rule, so it returns False.
            Select Case .Execution
                Case "Monthly" : .ExecutionBox = Box.Box("Monthly")
                Case "Weekly" : .ExecutionBox = Box.Box("Weekly")
                Case "Daily" : .ExecutionBox = Box.Box("Daily")
            End Select
            ' A run writes its time into the execution box (ServiceClass, TasksEditor).
            .LastExecutionTime = New Time.Minute(If(.ExecutionBox, Box).DateValue("LastExecutionTime"))
            ' RepeatMins always comes from the Daily sub-box, whatever Execution says, and it
            ' decides which branch IsTaskMature takes.
            .RepeatMins = Box.Box("Daily").IntegerValue("RepeatMins")
            .Box = Box
        End With
    End Sub

    ''' <summary>
    ''' Each call stores the check minute in DoTimeMin, and IsTaskMature copies it to DoTime, so the
    ''' helpers below see the minute of the latest IsMature call.
    ''' </summary>
    Public ReadOnly Property IsMature() As Boolean
        Get
            DoTimeMin = New Time.Minute(Now)
            Return IsTaskMature()
        End Get
    End Property

    Public ReadOnly Property IsMature(ByVal OnMinute As Time.Minute) As Boolean
        Get
            DoTimeMin = OnMinute
            Return IsTaskMature()
        End Get
    End Property
    Private DoTimeMin As Time.Minute

    Private DoTime As DateTime

    Private Function IsTaskMature() As Boolean

        DoTime = DoTimeMin.Time
        Dim [Step] As Short = 1
        Dim ExecBox As DataBox
        Dim Time As DateTime
        Dim Box As DataBox

        With Me
            If .InExecution Then
                IsTaskMature = False
            Else
                If .LastExecutionTime.Equals(Nothing) Then
                Else
                    If .RepeatMins = 0 Then
                        ' Without repeats, a task whose last run plus one Step is not earlier than
                        ' the check minute is not due.
                        If (.LastExecutionTime + [Step]).Time >= DoTimeMin.Time Then
                            IsTaskMature = False
                            Exit Function
                        End If
                        ' A last run on the check date after the start time of day means that
                        ' day's run is done. Example: start 08:00, last run today at 08:01, so any
                        ' later check today gives False.
                        If CType(.LastExecutionTime, Time.Hour).Date = DoTime.Date AndAlso .LastExecutionTime.Time.TimeOfDay > .StartTime.Time.TimeOfDay Then
                            Return False
                        End If
                        ' Only the check minute whose Hour.Value and Value match StartTime can
                        ' make a non-repeating task mature; the Execution rule then decides the
                        ' day, and an unknown Execution leaves the default False.
                        If StartTime.Hour.Value = DoTimeMin.Hour.Value AndAlso StartTime.Value = DoTimeMin.Value Then
                            ExecBox = .ExecutionBox
                            Select Case .Execution
                                Case "Monthly"
                                    IsTaskMature = IsMatureMonthly(ExecBox)
                                    Exit Function
                                Case "Weekly"
                                    IsTaskMature = IsMatureWeekly(ExecBox)
                                    Exit Function
                                Case "Daily"
                                    IsTaskMature = IsMatureDaily(ExecBox)
                                    Exit Function
                            End Select
                        End If
                    Else
                        ' The repeat anchor is StartTime while it lies after the check minute.
                        ' Otherwise it is the check minute's date at the start hour and minute.
                        If StartTime.Time > DoTimeMin.Time Then
                            Time = StartTime.Time
                        Else
                            Time = New Date(DoTime.Year, DoTime.Month, DoTime.Day, StartTime.Hour.Value, StartTime.Value, 0)
                        End If
                        ' The repeat count runs from midnight, not from the start time, and the
                        ' last run is not consulted. Example: start 08:10, RepeatMins 15. A check
                        ' at 08:30 gives 510 Mod 15 = 0 with the anchor 08:10 <= 08:30, so the day
                        ' rule is asked. A check at 08:25 gives 505 Mod 15 = 10 and fails.
                        If (StartTime.Hour.Value = DoTimeMin.Hour.Value AndAlso StartTime.Value = DoTimeMin.Value) Or _
                           (Time <= DoTimeMin.Time AndAlso ((DoTimeMin.Time.Hour * 60) + DoTimeMin.Time.Minute) Mod RepeatMins = 0) Then
                            Box = .ExecutionBox
                            Select Case .Execution
                                Case "Monthly"
                                    IsTaskMature = IsMatureMonthly(Box)
                                    Exit Function
                                Case "Weekly"
                                    IsTaskMature = IsMatureWeekly(Box)
                                    Exit Function
                                Case "Daily"
                                    Return IsMatureDaily(Box)
                            End Select
                        End If
                    End If
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Before StartDate the task is never due; Days then picks the rule, and any exception is
    ''' caught so the function ends with its default False. Step only records progress and does not
    ''' affect the result.
    ''' </summary>
    Private Function IsMatureDaily(ByVal Box As DataBox) As Boolean
        Dim [Step] As Integer
        Dim Execution As String
        Dim Time As Date
        Dim Every As Short

        Try
            [Step] = 1
            If Not Box.DateValue("StartDate").Date > DoTime.Date Then
                Execution = Box.Value("Days")
                Select Case Execution
                    ' Counting starts on StartTime's date and steps Every days until it passes the
                    ' check date. Example: StartTime on the 1st with Every 3 reaches the 7th (1,
                    ' 4, 7), which is due, but passes the 8th (1, 4, 7, 10). Every 0 returns False
                    ' first, since the loop would never advance.
                    Case "Every"
                        Time = CType(StartTime, Time.Hour).Date
                        [Step] = 2
                        Every = CShort(Box.IntegerValue("Every"))
                        If Every = 0 Then
                            Return False
                        End If
                        [Step] = 3
                        Do
                            If Time.Date = DoTime.Date Then
                                Return True
                            Else
                                Time = Time.AddDays(Every)
                                [Step] = 4
                            End If
                        Loop While Time.Date <= DoTime.Date
                        [Step] = 5
                        Return False
                    Case "Workdays"
                        Select Case DoTime.Date.DayOfWeek
                            Case DayOfWeek.Saturday, DayOfWeek.Sunday
                                Return False
                            Case DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday
                                Return True
                        End Select
                    ' Any other Days value counts every day as due.
                    Case Else
                        Return True
                End Select
            End If
        Catch Exception As Exception

        End Try
    End Function

    ''' <summary>
    ''' Days lists the due weekdays as DayOfWeek numbers in text, Sunday 0 to Saturday 6, so "15"
    ''' selects Monday and Friday; a weekday that is not listed leaves the default False, and a task
    ''' that was never run is due on a listed day.
    ''' </summary>
    Private Function IsMatureWeekly(ByVal Box As DataBox) As Boolean
        Dim Days As String = Box.Value("Days")
        Dim Time As DateTime
        Dim Every As Short
        Dim Week As Time.Week
        Dim DateSpan As Time.DateSpan
        Dim Weeks As Integer

        If Days = "" Then Days = String.Empty
        If Days.IndexOf(CStr(DoTime.Date.DayOfWeek)) >= 0 Then
            If LastExecutionTime.Equals(Nothing) Then
                Return True
            Else
                Every = CType(Box.IntegerValue("Every"), Short)
                If Every = 0 Then Return False
                ' The reference date is Dates.Lower of the last run date and the check date,
                ' falling back to the check date; it is then moved to the check date's weekday
                ' within its own week, so the week count compares like days.
                Time = cc.NorlaRix.Time.Dates.Lower(CType(LastExecutionTime, Time.Hour).Date, DoTime.Date)
                If Time.Equals(Nothing) Then Time = DoTime.Date
                If Time.DayOfWeek <> DoTime.Date.DayOfWeek Then
                    Week = New Time.Week(Time)
                    For Each Day As Time.Day In Week.Days
                        If Day.Value.DayOfWeek = DoTime.Date.DayOfWeek Then
                            Time = Day.Value + Time.TimeOfDay
                            Exit For
                        End If
                    Next
                End If
                DateSpan = New Time.DateSpan(Time.Date, DoTime.Date)
                ' Weeks is one less than the number of entries in DateSpan.Weeks, and the task is
                ' due when it divides by Every; Every 0 already returned False before this Mod.
                Weeks = DateSpan.Weeks.Length - 1
                Return Weeks Mod Every = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Months holds two-digit month numbers as text, matched against the check date's "MM" where an even number of digits stands before it. On 2
    ''' selects the nth given weekday of the month, On 3 the last day of the month, and anything
    ''' else the day number stored in Every.
    ''' </summary>
    Private Function IsMatureMonthly(ByVal Box As DataBox) As Boolean
        ' When no listed month matches, the function ends with its default False.
        Dim AdmissibleMonths As String = Box.Value("Months")
        Dim AdmissibleOnDay As DayOfWeek
        Dim IsOnDay As Boolean
        Dim DoTimeOnDay As DayOfWeek
        Dim Time As Date
        Dim DayWeek As Short
        Dim DoTimeWeek As Short
        Dim Days As Short
        Dim DoTimeDay As Short
        Dim MatchedWeek As Short

        If AdmissibleMonths = "" Then AdmissibleMonths = String.Empty
        If HasMonth(AdmissibleMonths, Format(DoTime, "MM")) Then
            Select Case Box.IntegerValue("On")
                Case 2
                    DoTimeOnDay = DoTime.Date.DayOfWeek
                    AdmissibleOnDay = CType(Box.IntegerValue("Day"), DayOfWeek)
                    IsOnDay = DoTimeOnDay = AdmissibleOnDay
                    If IsOnDay Then
                        ' Week is stored counting from 0, so DayWeek 1 is the first occurrence.
                        ' The loop counts occurrences of the check date's weekday from the first
                        ' of the month; reaching the check date returns True if the count equals
                        ' DayWeek, and otherwise keeps the count in MatchedWeek.
                        DayWeek = CType(Box.IntegerValue("Week") + 1, Short)
                        Time = CType(DoTimeMin, cc.NorlaRix.Time.Day).Month.FirstDate
                        Days = CShort(DateTime.DaysInMonth(DoTime.Date.Year, DoTime.Date.Month))
                        For DoTimeDay = 1 To Days
                            If Time.DayOfWeek = DoTimeOnDay Then
                                DoTimeWeek = DoTimeWeek + 1
                                If Time = DoTime.Date Then
                                    If DayWeek = DoTimeWeek Then
                                        Return True
                                    Else
                                        MatchedWeek = DoTimeWeek
                                    End If
                                End If
                            End If
                            Time = Time.AddDays(1)
                        Next
                        ' DayWeek 5 also accepts the last occurrence, even in a month that has
                        ' only four. Example: with four Mondays and Week 4, a check on the fourth
                        ' Monday gives MatchedWeek 4 = DoTimeWeek 4, so True.
                        If DayWeek = 5 And MatchedWeek = DoTimeWeek Then
                            Return True
                        End If
                    End If
                Case 3
                    ' Matches only the last date of the check minute's month.
                    Return (DoTime.Date = CType(DoTimeMin, cc.NorlaRix.Time.Day).Month.LastDate.Date)
                Case Else
                    ' The day of the month must equal Every, so Every 31 never matches in a 30-day
                    ' month.
                    Return DoTime.Date.Day = Box.IntegerValue("Every")
            End Select
        End If
    End Function

    ''' <summary>
    ''' Only digit characters before a hit are counted, so separators may appear, and a hit that
    ''' straddles two entries is skipped. Example: in "0112" the search for "11" hits index 1 after
    ''' one digit, which is odd, and finds no later hit, so False; "12" hits index 2 after two
    ''' digits and gives True.
    ''' </summary>
    Private Function HasMonth(ByVal Months As String, ByVal Month As String) As Boolean
        Dim Index As Integer = Months.IndexOf(Month)
        Do While Index >= 0
            If Linq.Enumerable.Count(Months.Substring(0, Index), AddressOf Char.IsDigit) Mod 2 = 0 Then Return True
            Index = Months.IndexOf(Month, Index + 1)
        Loop
        Return False
    End Function
End Class
End Namespace
