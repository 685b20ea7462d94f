Option Compare Text

Imports System.Diagnostics
Imports System.Environment
Imports System.Reflection

Imports System.Text
Imports System.Windows

Imports System.Math
Imports System.Globalization

Imports Microsoft.VisualBasic.FileIO
Imports cc.NorlaRix.Time
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Execution
Imports cc.NorlaRix.Text

Imports System.Windows.Forms

Namespace NorlaRix
''' <summary>
''' Helper und Eigenschaftsklasse für das Programm selbst
''' </summary>
Public Class Application
    ''' <summary>
    ''' Name der Applikation, z.B. activeWON
    ''' </summary>
    Private Shared mId As String
    ''' <summary>
    ''' Returns the stored id, or on first read the simple name of the assembly that holds this
    ''' class. Option Compare Text makes an unset (Nothing) field compare equal to "", so the
    ''' fallback also covers a field that was never assigned. Assigning "" brings the fallback back
    ''' on the next read.
    ''' </summary>
    Private Shared Property Id1() As String
        Get
            If mId = "" Then
                mId = BaseAssembly.Name
            End If
            Return mId
        End Get
        Set(ByVal Value As String)
            mId = Value
        End Set
    End Property

    ''' <summary>
    ''' Icon der Applikation
    ''' </summary>
    Public Shared Icon As Drawing.Icon

    ''' <summary>
    ''' Backs Name and has no default. Log file, temp folder and registry path are all built from
    ''' Name, so with Name unset the log file is named just ".Log".
    ''' </summary>
    Private Shared mName As String
    ''' <summary>
    ''' Kurzname des Programmes, z.B. "g.Fe"
    ''' </summary>
    Public Shared Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Private Shared mShortName As String

    ''' <summary>
    ''' Copies Name into the backing field only while that field is empty. If Name is still Nothing
    ''' the copy stays empty and is tried again on the next read.
    ''' </summary>
    Private Shared Property ShortName1() As String
        Get
            If mShortName = "" Then
                mShortName = Name
            End If
            Return mShortName
        End Get
        Set(ByVal Value As String)
            mShortName = Value
        End Set
    End Property

    Private Shared mText As String
    ''' <summary>
    ''' Name des Hauptform der Applikation
    ''' </summary>
    Public Shared Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
        End Set
    End Property

    Private Shared mSpeedMeasures As SpeedMeasures
    ''' <summary>
    ''' Created once. Measuring is enabled only when the joined command line contains "$Speed"
    ''' anywhere, ignoring case. Because this is a substring test, passing only "$SpeedLog" turns on
    ''' both measuring and log mode. Log mode is checked only after measuring is enabled.
    ''' </summary>
    Public Shared ReadOnly Property SpeedMeasurement() As SpeedMeasures
        Get
            If mSpeedMeasures Is Nothing Then
                mSpeedMeasures = New SpeedMeasures
                mSpeedMeasures.IsEnabled = Args.ContainsTerm("$Speed")
                If mSpeedMeasures.IsEnabled Then
                    mSpeedMeasures.IsLogMode = Args.ContainsTerm("$SpeedLog")
                End If
            End If
            Return mSpeedMeasures
        End Get
    End Property

    Private Shared mArgs As CommandLineArgs
    ''' <summary>
    ''' The process command line is parsed once, on first access, and this instance is reused for
    ''' the process lifetime.
    ''' </summary>
    Public Shared ReadOnly Property Args() As CommandLineArgs
        Get
            If mArgs Is Nothing Then
                mArgs = New CommandLineArgs
            End If
            Return mArgs
        End Get
    End Property

    Private Shared mUserName As String
    ''' <summary>
    ''' Name des User
    ''' </summary>
    Public Shared Function UserName() As String
        If mUserName = String.Empty Then
            Try
                mUserName = [Get].NewId()
                mUserName = My.Computer.Name
                If My.User.Name.StartsWith(mUserName) Then
                    mUserName = My.User.Name
                Else
                    mUserName = mUserName & "/" & My.User.Name
                End If
            Catch ex As Exception

            End Try
        End If
        Return mUserName
    End Function

    Private Shared mSessionId As String
    ''' <summary>
    '''   Verkürzter Id für diesen Session;beim Starten einer Applikation wird hier ein Zahl generiert,
    '''   die bis zum nächsten Start der Applikation nicht verändert wird. 
    ''' </summary>
    Public Shared Overloads ReadOnly Property SessionId() As String
        Get
            ' Filled once per process from the first four characters of a new id, so NewId must
            ' return at least four characters. Every later read returns the same value.
            If mSessionId = String.Empty Then
                mSessionId = [Get].NewId.Substring(0, 4)
            End If
            Return mSessionId
        End Get
    End Property

#Region " Box-Kopien "
    Private Shared mSettingsBox As DataBox
    ''' <summary>
    ''' Box mit Programmeinstellungen
    ''' </summary>
    Public Shared ReadOnly Property SettingsBox() As DataBox
        Get
            ' The settings file path is concatenated with no separator added: bin directory
            ' FileDir, then assembly name, then ".Settings.Xml". An assembly "App" gives
            ' "<FileDir>App.Settings.Xml". The box is created once and shared.
            If mSettingsBox Is Nothing Then
                Dim I As String = My.Application.Info.AssemblyName
                mSettingsBox = New DataBox("Settings", BinDir.FileDir & I & ".Settings.Xml")
            End If
            Return mSettingsBox
        End Get
    End Property

#End Region

#Region " Benötigte oberste Win32Window ermitteln "
    ''' <summary>
    ''' Each call asks a new WindowInfos instance. Nothing is cached here.
    ''' </summary>
    Public Shared Function GetTopLevelWin32Window() As IWin32Window
        Dim WI As New WindowInfos
        GetTopLevelWin32Window = WI.GetTopLevelWin32Window
    End Function
#End Region

#Region " Logging "
    Private Shared mLogDir As Dir
    ''' <summary>
    ''' Verzeichnis mit Logfiles
    ''' </summary>
    Public Shared Property LogDir() As Dir
        Get
            ' Resolved once. The target is the "Log" subfolder of the bin directory; when Create
            ' reports failure, the bin directory itself is used instead. An assigned value
            ' replaces the cached one.
            If mLogDir Is Nothing Then
                mLogDir = BinDir.Dir("Log")
                If mLogDir.Create() = False Then
                    mLogDir = mLogDir.Parent
                End If
            End If
            Return mLogDir
        End Get
        Set(ByVal Value As Dir)
            mLogDir = Value
        End Set
    End Property

    Private Shared mLogFile As LogFile
    Public Shared Property LogFile() As LogFile
        Get
            ' Created once with plain-text log type, inside Directories.LogDir (which forwards to
            ' LogDir above) and named from Name. Changing Name or LogDir later does not move an
            ' existing log file.
            If mLogFile Is Nothing Then
                Dim FN As String = Application.Directories.LogDir.File(Application.Name & ".Log").LongName
                mLogFile = New LogFile(FN, LogFile.LogFileTypes.LogText)
            End If
            Return mLogFile
        End Get
        Set(ByVal Value As LogFile)
            mLogFile = Value
        End Set
    End Property
#End Region

    Public Shared SplashScreen As Form
    Public Shared ParentForm As Form

#Region " Idle measurement "
    ''' <summary>
    ''' Set by each read of IdleTime. The next Idle event then clears it instead of restarting the
    ''' measure, so the activity that led to the read does not reset the idle clock.
    ''' </summary>
    Private Shared StopIdleMeassure As Boolean
    Private Shared mIdleMeasure As Measure
    ''' <summary>
    ''' Starts measuring on first use, so reading idle state never yields Nothing.
    ''' </summary>
    Private Shared ReadOnly Property IdleMeasure() As Measure
        Get
            If mIdleMeasure Is Nothing Then
                BeginIdleMeasure()
            End If
            Return mIdleMeasure
        End Get
    End Property

    Private Shared LastIdleTime As TimeSpan
    ''' <summary>
    ''' Safe to call repeatedly: only the first call creates the measure, attaches the Idle handler
    ''' and installs the message filter. The filter applies to the message loop of the calling
    ''' thread.
    ''' </summary>
    Public Shared Sub BeginIdleMeasure()
        If mIdleMeasure Is Nothing Then
            mIdleMeasure = New Measure
            AddHandler Windows.Forms.Application.Idle,
                  New EventHandler(AddressOf Appl_Idle)
            Windows.Forms.Application.AddMessageFilter(New MessageWatch)
        End If
    End Sub

    ''' <summary>
    ''' Mono raises Idle at every turn of its message loop, also when no message came; so the measure
    ''' starts again only when a message came since the last Idle. WM_ENTERIDLE (&amp;H121), which a
    ''' modal loop sends while it waits, tells of idleness and does not count.
    ''' </summary>
    Private Shared HadMessage As Boolean = True
    ''' <summary>
    ''' Watches messages only. Returning False lets every message be dispatched as usual; the filter
    ''' just records that real traffic happened.
    ''' </summary>
    Private Class MessageWatch
        Implements Windows.Forms.IMessageFilter
        Public Function PreFilterMessage(ByRef m As Windows.Forms.Message) As Boolean Implements Windows.Forms.IMessageFilter.PreFilterMessage
            If m.Msg <> &H121 Then HadMessage = True
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Gives the time since the measure was last restarted by Appl_Idle, that is, since the last
    ''' idle turn that followed real message traffic.
    ''' </summary>
    Public Shared ReadOnly Property IdleTime As TimeSpan
        Get
            StopIdleMeassure = True
            If mIdleMeasure Is Nothing Then
                BeginIdleMeasure()
            End If
            Return IdleMeasure.Elapsed
        End Get
    End Property

    ''' <summary>
    ''' After a message, the first Idle restarts the measure and clears HadMessage. Later idle turns
    ''' with no new message leave the measure running, so Elapsed keeps growing. For example, a key
    ''' press restarts the clock, and 30 quiet seconds later IdleTime is about 30 s.
    ''' </summary>
    Private Shared Sub Appl_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
        If StopIdleMeassure Then
            StopIdleMeassure = False
        ElseIf HadMessage Then
            IdleMeasure.Start()
        End If
        HadMessage = False
    End Sub
#End Region

#Region " Neu starten  und beenden "

    ''' <summary>
    ''' Checks for a process named like the assembly; returns the default False when none is found.
    ''' </summary>
    Public Shared Function IsRunning() As Boolean
        If Processes.IsRunning(ExeShortName) Then
            IsRunning = True
        End If
    End Function


    Public Shared Sub Restart()
        Restart(Nothing)
    End Sub

    ''' <summary>
    ''' Starts the new instance before closing the given forms, then kills this process. Because of
    ''' the kill, Quit and any other shutdown code after this call do not run.
    ''' </summary>
    Public Shared Sub Restart(ByVal OpenForms As FormCollection)
        Dim f As New File(ExeLongName)
        f.Run()
        If OpenForms IsNot Nothing Then
            For Each F1 As Form In OpenForms
                F1.Close()
            Next
        End If
        EndProcess()
    End Sub

    ''' <summary>
    ''' Terminates at once without normal shutdown. Any exception from Kill is ignored.
    ''' </summary>
    Public Shared Sub EndProcess()
        Try
            Processes.CurrentProcess.Kill()
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Alle offenen Objecte schliessen
    ''' </summary>
    Public Shared Sub Quit()
        ' The translation is shut down only when the own dictionary is in use. After that the
        ' files in the temp folder are deleted.
        If World.Current.IsUseOwnDictionary Then
            World.Current.Translation.Quit()
        End If
        Directories.CleanTempDir()
    End Sub
    ''' <summary>
    ''' Unlike EndProcess, this asks the message loops to end, so forms go through their normal
    ''' close.
    ''' </summary>
    Sub ExitRun()
        Forms.Application.Exit()
    End Sub

#Region " ExeLongName "
    Public Shared ReadOnly Property ExeLongName() As String
        Get
            Return Forms.Application.ExecutablePath
        End Get
    End Property
    Public Shared ReadOnly Property ExeShortName() As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property
    ''' <summary>
    ''' Reads the file version info from disk on every access; VersionText reads it up to three
    ''' times.
    ''' </summary>
    Public Shared ReadOnly Property Version() As FileVersionInfo
        Get
            Return FileVersionInfo.GetVersionInfo(ExeLongName)
        End Get
    End Property

    ''' <summary>
    ''' The build part is shown only when it is non-zero, and the revision is never shown. Product
    ''' version 2.5.0.x gives "2.5", and 2.5.3.x gives "2.5.3".
    ''' </summary>
    Public Shared ReadOnly Property VersionText() As String
        Get
            If Version.ProductBuildPart = 0 Then
                VersionText = Version.ProductMajorPart & "." & Version.ProductMinorPart
            Else
                VersionText = Version.ProductMajorPart & "." & Version.ProductMinorPart & "." & Version.ProductBuildPart
            End If
        End Get
    End Property


#End Region

#Region " Wait-Cursor "
    Public Shared Property WaitCursor() As Boolean
        Get
            ' True only while the current cursor is the standard wait cursor.
            Return Forms.Cursor.Current.Equals(Forms.Cursors.WaitCursor)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Forms.Cursor.Current = Forms.Cursors.WaitCursor
            Else
                Forms.Cursor.Current = Forms.Cursors.Default
            End If
        End Set
    End Property

    ''' <summary>
    ''' A getter with a side effect: it sets the cursor and returns the previous state. A caller can
    ''' save that result and assign it back to WaitCursor afterwards to restore the cursor.
    ''' </summary>
    Public Shared ReadOnly Property WaitCursor(ByVal SetWait As Boolean) As Boolean
        Get
            Dim Result As Boolean = Forms.Cursor.Current.Equals(Forms.Cursors.WaitCursor)
            Forms.Cursor.Current = If(SetWait, Forms.Cursors.WaitCursor, Forms.Cursors.Default)
            Return Result
        End Get
    End Property
#End Region

#Region " LanguageISO "
    ''' <summary>
    ''' ISO-Kennung von ausgewählter Sprache (2-stellig, z.B. de; en)
    ''' </summary>
    Public Shared Property LanguageISO() As String
        Get
            ' Forwards to World.Current; no value is stored here.
            Return World.Current.LanguageISO
        End Get
        Set(ByVal Value As String)
            World.Current.LanguageISO = Value
        End Set
    End Property

    ''' <summary>
    ''' Id der "Current Culture"
    ''' </summary>
    Public Shared Property LanguageId() As World.LanguageIds
        Get
            ' Any failure in World while reading gives LanguageIds.Empty. A failing set is
            ' swallowed and leaves the previous language in place.
            Try
                Return World.Current.LanguageId
            Catch ex As Exception
                Return World.LanguageIds.Empty
            End Try

        End Get
        Set(ByVal Value As World.LanguageIds)
            Try
                World.Current.LanguageId = Value
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Shared Property IsUseOwnDictionary() As Boolean
        Get
            Return World.Current.IsUseOwnDictionary
        End Get
        Set(ByVal Value As Boolean)
            World.Current.IsUseOwnDictionary = Value
        End Set
    End Property
#End Region

#Region " Prozess-Priorität "
    ''' <summary>
    ''' An instance property, unlike most members here. It reads and writes the priority class of
    ''' the current process.
    ''' </summary>
    Public Property Priority() As Diagnostics.ProcessPriorityClass
        Get
            Return Process.GetCurrentProcess.PriorityClass
        End Get
        Set(ByVal Value As Diagnostics.ProcessPriorityClass)
            Process.GetCurrentProcess.PriorityClass = Value
        End Set
    End Property
#End Region

#Region " Decimal-Separator "
    Public Shared ReadOnly Property DecimalSeparator() As Char
        Get
            ' Uses the currency separators of the current culture, which can differ from the
            ' number separators. The String-to-Char conversion keeps only the first character.
            Return CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        End Get
    End Property

    Public Shared ReadOnly Property GroupSeparator() As Char
        Get
            Return CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        End Get
    End Property

    Public Shared ReadOnly Property DateSeparator() As Char
        Get
            ' Taken from the current culture; for example "." under German and "/" under US
            ' English.
            Return CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        End Get
    End Property

    Public Shared ReadOnly Property TimeSeparator() As Char
        Get
            Return CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
        End Get
    End Property
#End Region

#Region " Drucken "
    Public Shared ReadOnly Property HasJALMETOWriter() As Boolean
        Get
            ' True when a fixed registry value holds non-empty text. Under Option Compare Text a
            ' missing value (Nothing) is not greater than "", so it gives False.
            Dim I As String = Registry.Get("Software\ActMask Universe Virtual Printer SDK", "DispRunTaskMode")
            HasJALMETOWriter = I > ""
        End Get
    End Property
#End Region

#Region " Systemadministrator "
    Public Shared ReadOnly Property IsAdministrator() As Boolean
        Get
            ' Either the Windows built-in Administrators role or "$Admin$" somewhere in the
            ' command line is enough.
            Return IsWindowsAdministrator OrElse IsLinkAdministrator
        End Get
    End Property
    Public Shared ReadOnly Property IsWindowsAdministrator() As Boolean
        Get
            Return My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)
        End Get
    End Property
    Public Shared ReadOnly Property IsLinkAdministrator() As Boolean
        Get
            Return Args.IsLinkAdmin
        End Get
    End Property
#End Region

#Region " IsDeveloper "
    Private Shared mIsDeveloperEnvironment As Boolean
    Private Shared IsDeveloperEnvironmentDone As Boolean
    Public Shared ReadOnly Property IsDeveloperEnvironment() As Boolean
        Get
            ' Evaluated once and cached. It needs "$Dev" on the command line and a fixed local
            ' directory to exist; if either is missing the result stays False, even if the
            ' directory appears later.
            If Not IsDeveloperEnvironmentDone Then
                IsDeveloperEnvironmentDone = True
                If IsDeveloper Then
                    Dim D As New Dir("I:\CC\NorlaRix")
                    mIsDeveloperEnvironment = D.Exists
                End If
            End If
            Return mIsDeveloperEnvironment
        End Get
    End Property

    Public Shared ReadOnly Property IsDeveloper() As Boolean
        Get
            Return Args.IsDeveloper
        End Get
    End Property
#End Region

#Region " QuitTime "
    Private Shared mQuitTime As DateTime
    Private Shared IsQuitTimeDone As Boolean
    ''' <summary>
    ''' Until a value is assigned, each read comes from the command line; the parsing itself is
    ''' cached in Args. After any assignment, the assigned value wins, including DateTime.MinValue.
    ''' With neither source the result is DateTime.MinValue.
    ''' </summary>
    Public Shared Property QuitTime() As DateTime
        Get
            If IsQuitTimeDone Then
                Return mQuitTime
            Else
                Return Args.QuitTime
            End If
        End Get
        Set(ByVal Value As DateTime)
            IsQuitTimeDone = True
            mQuitTime = Value
        End Set
    End Property
#End Region

#Region " Logging "
    Private Shared IsLoggingDone As Boolean
    Private Shared mIsLogging As Boolean
    ''' <summary>
    ''' The command-line result is read on first access. Assigning a value marks it done, so the
    ''' command line is then never consulted.
    ''' </summary>
    Public Shared Property IsLogging() As Boolean
        Get
            If Not IsLoggingDone Then
                IsLoggingDone = True
                mIsLogging = Args.IsLogging
            End If
            Return mIsLogging
        End Get
        Set(ByVal Value As Boolean)
            mIsLogging = Value
            IsLoggingDone = True
        End Set
    End Property

    ''' <summary>
    ''' Checks IsLogging once here and again in the three-argument overload. The entry is written
    ''' with an empty value and a time prefix.
    ''' </summary>
    Public Shared Sub Log(ByVal Text As String)
        If IsLogging Then
            Log(Text, "")
        End If
    End Sub
    ''' <summary>
    ''' Marks the text as an exception entry by adding ".Ex" unless it already ends that way,
    ''' ignoring case. "Load" becomes "Load.Ex", while "Load.ex" is unchanged. The exception message
    ''' becomes the value, so Ex must not be Nothing.
    ''' </summary>
    Public Shared Sub Log(ByVal Text As String, ByVal Ex As Exception)
        If Not Text.ToLower.EndsWith(".ex") Then
            Text = Text & ".Ex"
        End If
        Log(Text, Ex.Message)
    End Sub
    Public Shared Sub Log(ByVal Text As String, ByVal Value As String)
        Log(Text, Value, True)
    End Sub
    Public Shared LogStartTime As DateTime
    Private Shared LastTotalMilliseconds As Integer
    ''' <summary>
    ''' The first timed call writes a blank line, a start header and another blank line. The "/" in
    ''' the header format is replaced by the culture's date separator. Untimed calls neither write
    ''' the header nor update the delta used by the next timed line.
    ''' </summary>
    Public Shared Sub Log(ByVal Text As String, ByVal Value As String, ByVal WithTime As Boolean)
        Dim T As TimeSpan
        If IsLogging Then
            If WithTime AndAlso LogStartTime.Equals(DateTime.MinValue) Then
                LogStartTime = Now
                LogFile.Log("")
                LogFile.Log("START LOG AT " & LogStartTime.ToString("dd/MM/yyyy HH:mm:ss"))
                LogFile.Log("")
            End If
            If WithTime Then
                T = Now - LogStartTime
                ' The prefix holds whole seconds padded to width 2, a comma, three-digit
                ' milliseconds, then the milliseconds since the previous timed line. For a
                ' previous line at 1200 ms and now 1.5 s, this gives " 1,500 - 300 - Text".
                ' LastTotalMilliseconds is an Integer, so the stored total is rounded.
                Text = Math.Floor(T.TotalSeconds).ToString("0").PadLeft(2) & "," & T.Milliseconds.ToString("000").PadLeft(3, "0"c) & " - " & (T.TotalMilliseconds - LastTotalMilliseconds).ToString("#,0").ToString & " - " & Text
                LastTotalMilliseconds = T.TotalMilliseconds
            End If
            LogFile.Log(Text, Value)
        End If
    End Sub
#End Region

#Region " Registry "
    Private Shared mRegistryPath As String
    Public Shared Property RegistryPath() As String
        Get
            ' The default "Software\NorlaRix\" & Name is built only once Name is non-empty; until
            ' then the path stays empty and is retried on each read. Assigning "" restores the
            ' default.
            If mRegistryPath = "" AndAlso Name > String.Empty Then
                mRegistryPath = "Software\NorlaRix\" & Name
            End If
            Return mRegistryPath
        End Get
        Set(ByVal Value As String)
            mRegistryPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Has side effects: it sets the shared Name and rebuilds the path. "Tool" gives
    ''' "Software\NorlaRix\Tool", and every later log and temp path uses "Tool" too.
    ''' </summary>
    Public Shared ReadOnly Property RegistryPath(ByVal AppName As String) As String
        Get
            Name = AppName
            mRegistryPath = ""
            Return RegistryPath()
        End Get
    End Property

#End Region

    Private Shared mProcess As Process
    Public Shared ReadOnly Property Process() As Process
        Get
            ' Fetched once; the same Process object is returned on every later read.
            If mProcess Is Nothing Then
                mProcess = Process.GetCurrentProcess
            End If
            Return mProcess
        End Get
    End Property

    ''' <summary>
    ''' ExecutingDirectory
    ''' </summary>
    Public Shared ReadOnly Property BinDir() As Dir
        Get
            ' The folder of the assembly that holds this class, as built by
            ' Directories.ExecutingDirectory.
            Return Directories.ExecutingDirectory
        End Get
    End Property

    ''' <summary>
    ''' Verzeichnis mit dynamischen Komponenten im BinDir
    ''' </summary>
    Public Shared ReadOnly Property DCDir() As Dir
        Get
            ' The "DynamicComponents" subfolder of the bin directory; it is not created here.
            Return Directories.DynamicComponentsDir
        End Get
    End Property

#Region " Klasse zu Klein - Einstellungsdateien "
    ''' <summary>
    ''' Keeps the setting files together with a parallel array of their alias names. The entry at
    ''' index i in one array belongs to the entry at index i in the other.
    ''' </summary>
    Public Class SecurityFiles

        ''' <summary>
        ''' Kopie des 1. von den Settingdateien, die hier benötigt werden.
        ''' </summary>
        Private mSettingFiles() As cc.NorlaRix.Data.File

        ''' <summary>
        ''' Instanznamen der darin enthaltenen Security = Name der Datei, in die die KLDAten kopiert wurden
        ''' </summary>
        Private mSetInstances() As String

        ''' <summary>
        ''' Keeps the passed array itself and fills the aliases in the same order. An empty array
        ''' gives an empty alias array. The Int16 counter limits this to 32767 files.
        ''' </summary>
        Public Sub New(ByVal SettingFiles() As cc.NorlaRix.Data.File)
            mSettingFiles = SettingFiles
            ReDim mSetInstances(SettingFiles.Length - 1)
            Dim I As Int16
            For Each F As cc.NorlaRix.Data.File In SettingFiles
                mSetInstances(I) = F.AliasName
                I += 1
            Next
        End Sub

        ''' <summary>
        ''' Settingdateien, die hier benötigt werden
        ''' </summary>
        Public ReadOnly Property SettingFiles() As cc.NorlaRix.Data.File()
            Get
                Return mSettingFiles
            End Get
        End Property

        ''' <summary>
        ''' Settingdateien, die hier benötigt werden
        ''' </summary>
        Public ReadOnly Property SettingFiles(ByVal Index As Integer) As cc.NorlaRix.Data.File
            Get
                ' An index outside the array throws IndexOutOfRangeException.
                Return mSettingFiles(Index)
            End Get
        End Property

        ''' <summary>
        ''' Returns the first file whose alias matches; under Option Compare Text the match ignores
        ''' case. Returns Nothing when no file matches.
        ''' </summary>
        Public ReadOnly Property SettingFiles(ByVal AliasName As String) As cc.NorlaRix.Data.File
            Get
                SettingFiles = Nothing
                Dim I As Int16
                For I = 0 To mSettingFiles.Length - 1
                    If mSettingFiles(I).AliasName = AliasName Then
                        SettingFiles = mSettingFiles(I)
                        Exit For
                    End If
                Next
            End Get
        End Property

        ''' <summary>
        ''' Die Kopien der Files sind im Temp-Dir
        ''' </summary>
        Public ReadOnly Property SetInstances() As String()
            Get
                Return mSetInstances
            End Get
        End Property

        ''' <summary>
        ''' Die Kopien der Files sind im Temp-Dir
        ''' </summary>
        Public ReadOnly Property SetInstance(ByVal Index As Int16) As String
            Get
                Return mSetInstances(Index)
            End Get
        End Property

        ''' <summary>
        ''' temporärer Name der Settingdatei 1
        ''' </summary>
        Public ReadOnly Property SetInstance() As String
            Get
                ' Alias of the first file; throws when the instance was built from an empty array.
                Return mSetInstances(0)
            End Get
        End Property

    End Class
#End Region

    ''' <summary>
    ''' Alle System-Directories, die von Applikation gebraucht werden.
    ''' </summary>
    Public Class Directories
        ''' <summary>
        ''' A Nothing argument leaves the array unset and the count at 0, so DataDirectory later
        ''' falls back to the bin directory.
        ''' </summary>
        Sub New(ByVal DataDirectories() As Dir)
            If DataDirectories IsNot Nothing Then
                mDataDirectory = DataDirectories
                mDataDirCount = DataDirectories.Length
            End If
        End Sub

#Region " BinDir "
        Private Shared mExecutingDirectory As Dir
        ''' <summary>
        ''' Built once from the location of the assembly that holds this code.
        ''' </summary>
        Public Shared ReadOnly Property ExecutingDirectory() As Dir
            Get
                If mExecutingDirectory Is Nothing Then
                    mExecutingDirectory = New Dir(BaseAssembly.FileId)
                End If
                Return mExecutingDirectory
            End Get
        End Property
#End Region

#Region " Bin-) DynamicComponentsDir "
        ''' <summary>
        ''' Verzeichnis mit allem, was im Assembly dyamisch geladen von www ist
        ''' </summary>
        Public Shared ReadOnly Property DynamicComponentsDir() As Dir
            Get
                ' Returns a new Dir object on every call; the folder is not created.
                Return ExecutingDirectory.Dir("DynamicComponents")
            End Get
        End Property
#End Region

#Region " Temp-Dir "
        Public Shared ReadOnly Property TempDir() As Dir
            Get
                ' Uses a subfolder named after Name inside the system temp path. When Create
                ' fails, the system temp folder itself is returned, and CleanTempDir then deletes
                ' files there.
                Dim D As New Dir(System.IO.Path.GetTempPath)
                D = D(Application.Name)
                If D.Create Then
                    Return D
                Else
                    Return D.Parent
                End If
            End Get
        End Property

        ''' <summary>
        ''' Löscht alles im Temp-Dir
        ''' </summary>
        Public Shared Sub CleanTempDir()
            TempDir.DeleteFiles()
        End Sub
        ''' <summary>
        ''' TempDir takes no argument, so SubDirName goes to Dir's default member on its result,
        ''' which selects a subfolder of the temp folder.
        ''' </summary>
        Public Shared Sub CleanTempDir(ByVal SubDirName As String)
            TempDir(SubDirName).DeleteFiles()
        End Sub
#End Region

#Region " Other Dirs "
        ''' <summary>
        ''' An instance-level alias for the shared ExecutingDirectory.
        ''' </summary>
        Public ReadOnly Property ExecutingDir() As Dir
            Get
                Return ExecutingDirectory
            End Get
        End Property


#End Region

        Private mDataDirectory() As Dir
        Private mDataDirCount As Integer

        Public Shared ReadOnly Property SystemDir() As Dir
            Get
                ' Read from the "windir" environment variable on each call.
                Return New Dir(System.Environment.GetEnvironmentVariable("windir"))
            End Get
        End Property

        ''' <summary>
        ''' DataDir auffinden (wenn für Applikations-Daten nicht gefunden), dann benutzt das Administrator-Dir
        ''' </summary>
        Public ReadOnly Property DataDirectory() As Dir()
            Get
                ' With no data directories given, a one-element array holding the bin directory is
                ' created. DataDirCount stays 0 in that case, so New Directories(Nothing) reports
                ' Length 1 here but a count of 0.
                If mDataDirectory Is Nothing Then
                    ReDim Preserve mDataDirectory(0)
                    mDataDirectory(0) = ExecutingDirectory
                End If
                Return mDataDirectory
            End Get
        End Property

        Public Shared ReadOnly Property LogDir() As Dir
            Get
                Return Application.LogDir
            End Get
        End Property

        Public ReadOnly Property DataDirCount() As Integer
            Get
                Return mDataDirCount
            End Get
        End Property

        Public Shared ReadOnly Property MyDocuments() As Dir
            Get
                ' A trailing backslash is appended to the folder path before building the Dir.
                Return New Dir(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\")
            End Get
        End Property

        Public Shared ReadOnly Property LocalApplicationData() As Dir
            Get
                Return New Dir(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GetExecutingAssembly gives the assembly that contains this code. That may be a library
    ''' rather than the started executable, and Id1 and ExecutingDirectory depend on it.
    ''' </summary>
    Public Class BaseAssembly
        Public Shared ReadOnly Property ExeAssembly() As Assembly
            Get
                Return Assembly.GetExecutingAssembly()
            End Get
        End Property

        Public Shared ReadOnly Property Name() As String
            Get
                Return ExeAssembly.GetName.Name
            End Get
        End Property
        Public Shared ReadOnly Property FileId() As FileId
            Get
                Return New FileId(ExeAssembly.Location)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Name/value pairs from the command line. mToString also keeps every trimmed argument joined
    ''' by CRLF; ContainsTerm and HasExactTerm search that text, not the parsed pairs.
    ''' </summary>
    Public Class CommandLineArgs
        Inherits TextValues
        ''' <summary>
        ''' GetCommandLineArgs also returns the executable path as its first element, so that path
        ''' becomes the first entry. Each argument is split at commas: "a=1,b=2" adds two entries.
        ''' </summary>
        Sub New()
            Dim EC As String
            For Each EC In GetCommandLineArgs()
                If EC > "" Then
                    Dim T0 As String() = EC.Split(CChar(","))
                    For Each T In T0
                        Me.AddArg(T)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' This constructor neither splits at commas nor adds the executable path.
        ''' </summary>
        Sub New(ByVal CommandLines() As String)
            For Each CL As String In CommandLines
                Me.AddArg(CL)
            Next
        End Sub

        ''' <summary>
        ''' Blank arguments are skipped. The name is the text before the first "=" and the value is
        ''' the rest. Without "=", the name is the current count as text: "$Dev" added as third
        ''' entry gets name "2". Duplicate names are all kept, and Item returns the first.
        ''' </summary>
        Private Sub AddArg(ByVal CommandLine As String)
            Dim Cx As String = CommandLine.Trim
            If Cx > "" Then
                If mToString > "" Then
                    mToString &= vbCrLf
                End If
                mToString &= Cx
                Dim Name As String = String.Empty
                Dim P As Short = Cx.IndexOf("=")
                If P >= 0 Then
                    Name = Cx.Substring(0, P)
                    Cx = Cx.Substring(P + 1)
                End If
                If Name = String.Empty Then
                    Name = Count.ToString()
                End If
                Me.Add(Name, Cx)
            End If
        End Sub

        ''' <summary>
        ''' Matches names ignoring case. A miss returns a new empty TextValue rather than Nothing,
        ''' so callers can read its Text directly.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As TextValue
            Get
                For Each A As TextValue In Me
                    If A.Name IsNot Nothing AndAlso A.Name.ToLower.Equals(Name.ToLower) Then
                        Return A
                    End If
                Next
                Return New TextValue
            End Get
        End Property
        ''' <summary>
        ''' Returns the default False when no name matches.
        ''' </summary>
        Public Function ContainsKey(ByVal Name As String) As Boolean
            For Each A As TextValue In Me
                If A.Name IsNot Nothing AndAlso A.Name.Equals(Name, StringComparison.CurrentCultureIgnoreCase) Then
                    Return True
                End If
            Next
        End Function
        Public ReadOnly Property ContainsTerm(ByVal Term As String) As Boolean
            Get
                ' A plain substring test over the whole joined text, values and executable path
                ' included. "$Dev" therefore also matches "$Developer" or any value that contains
                ' it.
                Return Me.ToString.IndexOf(Term, StringComparison.CurrentCultureIgnoreCase) >= 0
            End Get
        End Property

        Private Function HasExactTerm(ByVal Term As String) As Boolean
            If ContainsTerm(Term) Then
                ' Line breaks become spaces, then the term must stand as a whole word at the
                ' start, in the middle or at the end. "a $Update b" matches, but "$Updates" does
                ' not. Text that is exactly the term and nothing else fails all three tests.
                Dim Z As String = Me.ToString.Replace(vbCrLf, " ")
                If Z.StartsWith(Term & " ", System.StringComparison.CurrentCultureIgnoreCase) OrElse _
                    Z.IndexOf(" " & Term & " ", System.StringComparison.CurrentCultureIgnoreCase) >= 0 OrElse _
                    Z.EndsWith(" " & Term, System.StringComparison.CurrentCultureIgnoreCase) Then
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Gibt es Parameter?
        ''' </summary>
        Public ReadOnly Property HasArgs() As Boolean
            Get
                ' More than one entry is needed because the default constructor stores the
                ' executable path as the first entry.
                Return Count > 1
            End Get
        End Property

        Public Function GetValue(ByVal Name As String) As String
            Dim V As TextValue = Me(Name)
            If V IsNot Nothing Then
                Return V.Text
            Else
                Return ""
            End If
        End Function

        Public Function HasValue(ByVal Name As String, ByVal Value As String) As Boolean
            ' Compares the value ignoring case; a missing name yields the empty text of the fresh
            ' TextValue.
            HasValue = GetValue(Name).Equals(Value, StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' True forms are "true", "1", "-1" and "yes"; false forms are "false", "0" and "no", all
        ''' ignoring case. Anything else returns the default False for both requests.
        ''' </summary>
        Public Function HasValue(ByVal Name As String, ByVal Value As Boolean) As Boolean
            Dim V As String = GetValue(Name)
            If V.Equals(Value.ToString, StringComparison.CurrentCultureIgnoreCase) Then
                Return True
            End If
            If Value AndAlso (V = "1" OrElse V = "-1" OrElse V.ToLower = "yes") Then
                Return True
            End If
            If Not Value AndAlso (V = "0" OrElse V.ToLower = "no") Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' Debug=True
        ''' </summary>
        Public ReadOnly Property IsDebugMode() As Boolean
            Get
                ' Returns False without arguments, and also when Debug is anything other than
                ' true.
                If HasArgs Then
                    Return HasValue("Debug", "true")
                End If
            End Get
        End Property

        Private mIsDeveloper As Boolean
        Private IsDeveloperDone As Boolean
        ''' <summary>
        ''' gibt es "$Dev " als Kommandozeile ?
        ''' </summary>
        Public ReadOnly Property IsDeveloper() As Boolean
            Get
                If Not IsDeveloperDone Then
                    IsDeveloperDone = True
                    ' Cached after the first substring test for "$Dev".
                    mIsDeveloper = ContainsTerm("$Dev")
                End If
                Return mIsDeveloper
            End Get
        End Property

        Public ReadOnly Property IsLinkAdmin() As Boolean
            Get
                ' A substring test, so any argument containing "$Admin$" counts.
                Return ContainsTerm("$Admin$")
            End Get
        End Property

        Dim mQuitTime As DateTime
        Dim IsQuitTimeDone As Boolean
        Public ReadOnly Property QuitTime() As DateTime
            Get
                ' The result is cached only when "$QuitTime" appears; otherwise the text is
                ' scanned again on each read. An unparsable value leaves DateTime.MinValue and is
                ' cached.
                If Not IsQuitTimeDone AndAlso ContainsTerm("$QuitTime") Then
                    IsQuitTimeDone = True
                    Dim I As String = GetValue("$QuitTime")
                    If I > "" AndAlso IsDate(I) Then
                        mQuitTime = DateValue(I)
                        ' DateValue of a time-only text gives the zero date, so today is used
                        ' instead. "$QuitTime=18:30" gives today at 18:30, while a full date keeps
                        ' its own day.
                        If mQuitTime.Ticks = 0 Then
                            mQuitTime = Now.Date
                        End If
                        mQuitTime = mQuitTime.AddTicks(TimeValue(I).Ticks)
                    End If
                End If
                Return mQuitTime
            End Get
        End Property

        Private mIsLogging As Boolean
        Private IsLoggingDone As Boolean
        Public ReadOnly Property IsLogging() As Boolean
            Get
                If Not IsLoggingDone Then
                    IsLoggingDone = True
                    If HasArgs Then
                        ' Turned on by Log=true or by "Logging" anywhere in the text; without
                        ' arguments it stays False. Evaluated once.
                        mIsLogging = HasValue("Log", "true") OrElse ContainsTerm("Logging")
                    End If
                End If
                Return mIsLogging
            End Get
        End Property

        Public ReadOnly Property IsForseUpdate() As Boolean
            Get
                ' Requires "$Update" as a whole word; "$Updates" does not count.
                Return HasExactTerm("$Update")
            End Get
        End Property

        Public ReadOnly Property IsNoUpdate() As Boolean
            Get
                If HasArgs Then
                    ' "noupdate" as a substring (so "$NoUpdate" counts too) or Update set to
                    ' false, 0 or no. Without arguments it returns False.
                    Return ContainsTerm("noupdate") OrElse HasValue("Update", False)
                End If
            End Get
        End Property

        ''' <summary>
        ''' The executed comand line
        ''' </summary>
        Public Function GetCommandsLine() As String
            ' Removes the quoted text of Me(0) from Environment.CommandLine and trims the rest.
            ' When the executable was launched with its path in quotes, only the arguments remain.
            Return CommandLine.Replace("""" & Me(0).Text & """", "").Trim
        End Function

        Private mToString As String
        Public Overrides Function ToString() As String
            Return mToString
        End Function

    End Class

    ''' <summary>
    ''' One checkpoint: the time and, optionally, the memory at the moment of creation.
    ''' </summary>
    Public Class SpeedMeasure
        ''' <summary>
        ''' Funktion die gemessen wird 
        ''' </summary>
        Public ReadOnly Feature As String
        ''' <summary>
        ''' Besondere Details für Messpunkte
        ''' </summary>
        Public ReadOnly Text As String

        ''' <summary>
        ''' Falls TRUE: Dieser Messpunkt ist NACH der gemessenen Funktion
        ''' Falls FALSE: Dieser Messpunkt ist VOR der gemessenen Funktion 
        ''' </summary>
        Public IsAfter As Boolean

        ''' <summary>
        ''' DateTimeCtrl.Now beim Start dieses Messpunktes
        ''' </summary>
        Public ActivationTime As DateTime

        ''' <summary>
        ''' PrivateMemorySize64 <see cref="Diagnostics.Process">
        ''' </see></summary>
        Public MemoryUsage As Long

        ''' <summary>
        ''' Feature and Text stay Nothing.
        ''' </summary>
        Sub New()
            ActivationTime = Now
        End Sub

        Sub New(ByVal Feature As String, ByVal Text As String)
            Me.Feature = Feature
            Me.Text = Text
            ActivationTime = Now
        End Sub

    End Class

    ''' <summary>
    ''' Collects checkpoints. In log mode each one is written as a CSV row at once; otherwise
    ''' ShowText writes all rows at the end.
    ''' </summary>
    Public Class SpeedMeasures
        Inherits Generic.List(Of SpeedMeasure)

        Public IsEnabled As Boolean = False
        Public IsLogMode As Boolean = False
        Public IsEnableMemory As Boolean

        ''' <summary>
        ''' Zero or less means no limit. Otherwise Add ignores new checkpoints once Count reaches
        ''' the limit.
        ''' </summary>
        Public MaxItems As Int32

        ''' <summary>
        ''' Running state for log-mode rows. These fields hold across calls the first time, previous
        ''' time and previous memory that ShowText keeps in locals.
        ''' </summary>
        Private FirstD As DateTime, LastD As Date, Bytes As Long, LBytes As Int64
        Private mFile As cc.NorlaRix.Data.File

        Sub New()
        End Sub

        ''' <summary>
        ''' Adds a Before checkpoint.
        ''' </summary>
        Public Overloads Sub Add(ByVal Feature As String, ByVal Text As String)
            If IsEnabled Then
                Add(Feature, Text, False)
            End If
        End Sub

        ''' <summary>
        ''' Memory is captured before the item joins the list. The row is written afterwards, so
        ''' GetBeforeTime already finds the new item.
        ''' </summary>
        Public Overloads Sub Add(ByVal Feature As String, ByVal Text As String, ByVal IsAfter As Boolean)
            If IsEnabled AndAlso (MaxItems <= 0 OrElse Count < MaxItems) Then
                Dim S As New SpeedMeasure(Feature, Text)
                S.IsAfter = IsAfter
                SetMemory(S)
                MyBase.Add(S)
                If IsLogMode Then
                    AddLogText(S)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Dropping the file makes the next File access choose and prepare one again; in log mode
        ''' the file is rewritten with only the header.
        ''' </summary>
        Public Overloads Sub Clear()
            MyBase.Clear()
            mFile = Nothing
        End Sub

        ''' <summary>
        ''' Takes a fresh process snapshot each time, so the reading is current.
        ''' </summary>
        Private Sub SetMemory(ByVal Measure As SpeedMeasure)
            If IsEnableMemory Then
                Measure.MemoryUsage = Process.GetCurrentProcess.PrivateMemorySize64
            End If
        End Sub

        Public Function ShowText() As File
            Return ShowText(0)
        End Function

        ''' <summary>
        ''' In log mode the rows are already on disk, so the file is just run. Otherwise a CSV is
        ''' built per row with step time since the previous row, time since the matching Before, and
        ''' total time since the first row. Before "Load" at 0 ms and After "Load" at 120 ms give
        ''' 120;120;120 on the second row. A positive RowCount limits the rows.
        ''' </summary>
        Public Function ShowText(ByVal RowCount As Int32) As File
            If IsLogMode Then
                File.Run()
                ShowText = File
            Else
                Dim SB As New System.Text.StringBuilder
                SB.AppendLine("Feature;Text;Entry;ActivationTime;Step Usage ms;Entry usage ms;Total usage;Memory usage;Bytes")
                Dim FirstTime As DateTime, LastTime As DateTime, I As Int32, LMem As Int64
                For Each S As SpeedMeasure In Me
                    If FirstTime.Equals(DateTime.MinValue) Then
                        FirstTime = S.ActivationTime
                    End If
                    Dim Timediff As String = ""
                    Dim MiliSecs As TimeSpan = (S.ActivationTime - LastTime)
                    If Not LastTime.Equals(DateTime.MinValue) Then
                        Timediff = MiliSecs.TotalMilliseconds
                    End If
                    Dim IsAfters As String
                    If S.IsAfter Then
                        IsAfters = "After"
                    Else
                        IsAfters = "Before"
                    End If
                    Dim TotalUsage = (S.ActivationTime - FirstTime).TotalMilliseconds.ToString
                    SB.Append(S.Feature & ";" & S.Text & ";" & IsAfters & ";" & S.ActivationTime.TimeOfDay.ToString & ";" & Timediff & ";" & GetBeforeTime(S) & ";" & TotalUsage)
                    If IsEnableMemory Then
                        Dim dMem As Int64
                        ' The first row shows a memory delta of 0 because there is no earlier
                        ' reading.
                        If LMem = 0 Then
                            dMem = 0
                        Else
                            dMem = S.MemoryUsage - LMem
                        End If
                        LMem = S.MemoryUsage
                        SB.Append(";" & S.MemoryUsage.ToString & ";" & CStr(dMem))
                    End If
                    SB.Append(vbCrLf)
                    LastTime = S.ActivationTime
                    If RowCount > 0 Then
                        I += 1
                        If I = RowCount Then
                            Exit For
                        End If
                    End If
                Next
                ' The content replaces the whole file before it is run.
                File.Content = SB.ToString
                File.Run()
                SB = Nothing
                ShowText = File
            End If
        End Function

        ''' <summary>
        ''' Uses the same row layout as ShowText, but keeps the previous time and memory in fields
        ''' because rows arrive one at a time.
        ''' </summary>
        Private Sub AddLogText(ByVal Measure As SpeedMeasure)
            If FirstD.Equals(DateTime.MinValue) Then
                FirstD = Measure.ActivationTime
            End If
            Dim Timediff As String = ""
            Dim MiliSecs As TimeSpan = (Measure.ActivationTime - LastD)
            If Not LastD.Equals(DateTime.MinValue) Then
                Timediff = MiliSecs.TotalMilliseconds
            End If
            Dim IsAfters As String
            If Measure.IsAfter Then
                IsAfters = "After"
            Else
                IsAfters = "Before"
            End If
            Dim TotalUsage = (Measure.ActivationTime - FirstD).TotalMilliseconds.ToString
            Dim Row As String = Measure.Feature & ";" & Measure.Text & ";" & IsAfters & ";" & Measure.ActivationTime.TimeOfDay.ToString & ";" & Timediff & ";" & GetBeforeTime(Measure) & ";" & TotalUsage
            If IsEnableMemory Then
                If LBytes = 0 Then
                    Bytes = 0
                Else
                    Bytes = Measure.MemoryUsage - LBytes
                End If
                LBytes = Measure.MemoryUsage
                Row &= ";" & Measure.MemoryUsage.ToString & ";" & CStr(Bytes)
            End If
            File.Add(Row & vbCrLf)
            LastD = Measure.ActivationTime
        End Sub

        ''' <summary>
        ''' Chosen once. In log mode it is SpeedMeasurement.csv in the bin "Log" folder when that
        ''' folder exists and the header could be written; otherwise the same name on the desktop.
        ''' Outside log mode it is a new temp file with a Csv extension.
        ''' </summary>
        Public ReadOnly Property File() As File
            Get
                If mFile Is Nothing Then
                    If IsLogMode Then
                        If Application.BinDir.Dir("Log").Exists Then
                            mFile = Application.BinDir.Dir("Log").File("SpeedMeasurement.csv")
                        End If
                        If mFile Is Nothing OrElse InitFile(mFile) Is Nothing Then
                            mFile = cc.NorlaRix.Data.Dir.SpecialDirs.DesktopDirectory.File("SpeedMeasurement.csv")
                            InitFile(mFile)
                        End If
                    Else
                        mFile = New TempFile
                        mFile.Ext = "Csv"
                    End If
                End If
                Return mFile
            End Get
        End Property

        ''' <summary>
        ''' Deletes the file, then writes the header. An empty file afterwards counts as a failed
        ''' write and gives Nothing, which makes File switch to the desktop.
        ''' </summary>
        Private Function InitFile(ByVal File As cc.NorlaRix.Data.File) As StringBuilder
            File.Delete()
            Dim SB As New System.Text.StringBuilder
            SB.AppendLine("Feature;Text;Entry;ActivationTime;Step Usage ms;Entry usage ms;Total usage;Memory usage;Bytes")
            File.Content = SB.ToString
            If File.IsEmpty Then
                Return Nothing
            Else
                Return SB
            End If
        End Function

        ''' <summary>
        ''' Scans up to and including the given checkpoint and keeps the last Before with the same
        ''' Feature and Text; these match ignoring case under Option Compare Text. For a Before row
        ''' this finds itself and gives "0". Before at .000 and After at .250 give "250"; with no
        ''' Before the result is "".
        ''' </summary>
        Private Function GetBeforeTime(ByVal aMeasure As SpeedMeasure) As String
            Dim B As SpeedMeasure = Nothing
            For Each S As SpeedMeasure In Me
                If Not S.IsAfter AndAlso S.Feature = aMeasure.Feature AndAlso S.Text = aMeasure.Text Then
                    B = S
                End If
                If S Is aMeasure Then Exit For
            Next
            If B IsNot Nothing Then
                Return (aMeasure.ActivationTime - B.ActivationTime).TotalMilliseconds.ToString
            End If
            Return ""
        End Function

    End Class

    ''' <summary>
    ''' An idle job that shows elapsed time in a text box. WaitIdleSeconds tells the caller how long
    ''' to wait.
    ''' </summary>
    Public Class IdleJob
        Implements cc.NorlaRix.Execution.IIdleJob

        Private mTextBox As System.Windows.Forms.TextBox
        Private Secs As Integer
        Private M As Measure

        Sub New(ByVal TextBox As TextBox, ByVal Secs As Integer)
            MyBase.New()
            mTextBox = TextBox
            Me.Secs = Secs
            M = New Measure
        End Sub

        Private Count As Integer

        Public Sub Fill() Implements IIdleJob.Fill
            Count += 1
            ' Elapsed.Seconds is only the seconds component, 0 to 59: after 75 s it shows
            ' "Time15".
            mTextBox.Text = "Time" & M.Elapsed.Seconds & "  Secs " & Me.Secs
        End Sub

        Public ReadOnly Property WaitIdleSeconds() As Integer Implements IIdleJob.WaitIdleSeconds
            Get
                Return Secs
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Carries one log entry; ToString builds its display text.
    ''' </summary>
    Public Class LogEventArgs
        Public Text As String
        Public Value As String
        Public IsErr As Boolean
        Public Ex As Exception

        Sub New()
        End Sub

        Sub New(ByVal Text As String)
            Me.Text = Text
        End Sub

        Sub New(ByVal Text As String, ByVal Value As String)
            Me.Text = Text
            Me.Value = Value
        End Sub

        Public Function ToLegend() As String
            Return ToString()
        End Function

        ''' <summary>
        ''' Gives "Text: Value" when a value is present, then ": message" for an exception. Text
        ''' "Save" with message "Denied" gives "Save: Denied". With empty Text a localized error
        ''' text stands first.
        ''' </summary>
        Public Overrides Function ToString() As String
            ToString = Me.Text
            If Value > "" Then
                ToString &= ": " & Value
            End If
            If Ex IsNot Nothing Then
                If ToString = "" Then
                    ToString = My.Texts.Error
                End If
                ToString &= ": " & Ex.Message
            End If
        End Function
    End Class

    ''' <summary>
    ''' Adds Cancel so a handler can stop the entry from being logged.
    ''' </summary>
    Public Class LogBeforeEventArgs
        Inherits LogEventArgs
        Public Cancel As Boolean

        Sub New()
        End Sub

        Sub New(ByVal Text As String)
            MyBase.New(Text)
        End Sub

        Sub New(ByVal Text As String, ByVal Value As String)
            MyBase.New(Text, Value)
        End Sub
    End Class
    ''' <summary>
    ''' Created on first access and shared by every caller.
    ''' </summary>
    Private Shared mIdleJobMaster As IdleJobMaster
    ''' <summary>
    ''' Ist bestimmt, um mehrere Idle-Jobs anzuhalten/laufen zu lassen
    ''' </summary>
    Public Shared ReadOnly Property IdleJobMaster() As IdleJobMaster
        Get
            If mIdleJobMaster Is Nothing Then
                mIdleJobMaster = New IdleJobMaster
            End If
            Return mIdleJobMaster
        End Get
    End Property
End Class
End Namespace
