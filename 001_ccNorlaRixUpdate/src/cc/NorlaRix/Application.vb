' Gathers process-wide helpers: a lazily parsed command-line dictionary, directory lookups,
' identity taken from the executing assembly, cursor and priority accessors, and a timed wait. The
' shared Args instance is created on first use and feeds IsDeveloperEnvironment, which is computed
' once and cached. Every instance constructor goes through Init, which assigns Id, Name,
' Description and Directory only when the license check passes. Otherwise Directory stays Nothing,
' and Id and Name fall back to the assembly name.
Namespace cc.NorlaRix
Public Class Application

    Private Shared mIsDeveloperEnvironment As Boolean
    Private Shared IsDeveloperEnvironmentDone As Boolean
    ''' <summary>
    ''' This is evaluated on the first read only. It is true when some command-line argument equals
    ''' "$Dev" ignoring case and a fixed local folder exists. Later reads return the cached value
    ''' even if that folder appears or disappears.
    ''' </summary>
    Public Shared ReadOnly Property IsDeveloperEnvironment As Boolean
        Get
            If Not IsDeveloperEnvironmentDone Then
                IsDeveloperEnvironmentDone = True
                If Args.ContainsTerm("$Dev") Then
                    Dim x = New Data.Dir("I:\CC\NorlaRix")
                    mIsDeveloperEnvironment = x.Exists
                End If
            End If
            Return mIsDeveloperEnvironment
        End Get
    End Property

    ''' <summary>
    ''' Keeps the given settings files and a parallel array of their alias names, in the same order
    ''' as the files.
    ''' </summary>
    Public Class SecurityFiles
        Public ReadOnly Property SettingFiles As Data.File()
            Get
                Return mSettingFiles
            End Get
        End Property
        Public ReadOnly Property SettingFiles(Index As Int32) As Data.File
            Get
                Return mSettingFiles(Index)
            End Get
        End Property
        ''' <summary>
        ''' A linear search that returns the first file whose alias matches exactly, with case
        ''' counted, or Nothing when none matches.
        ''' </summary>
        Public ReadOnly Property SettingFiles(AliasName As String) As Data.File
            Get
                Dim result As Data.File = Nothing
                For i As Int16 = 0 To mSettingFiles.Length - 1
                    If mSettingFiles(i).AliasName = AliasName Then
                        result = mSettingFiles(i)
                        Exit For
                    End If
                Next
                Return result
            End Get
        End Property
        Public ReadOnly Property SetInstances As String()
            Get
                Return mSetInstances
            End Get
        End Property
        Public ReadOnly Property SetInstance(Index As Int16) As String
            Get
                Return mSetInstances(Index)
            End Get
        End Property
        ''' <summary>
        ''' Returns the alias of the first file. It throws IndexOutOfRangeException when the class
        ''' was built from an empty array.
        ''' </summary>
        Public ReadOnly Property SetInstance As String
            Get
                Return mSetInstances(0)
            End Get
        End Property
        Private mSettingFiles As Data.File()
        Private mSetInstances() As String
        Public Sub New(SettingFiles As Data.File())
            mSettingFiles = SettingFiles
            ' For an empty input, ReDim to -1 gives a zero-length array, so the loop below adds
            ' nothing.
            ReDim mSetInstances(SettingFiles.Length - 1)
            Dim i As Int16
            For Each item As Data.File In SettingFiles
                mSetInstances(i) = item.AliasName
                i += 1
            Next
        End Sub
    End Class
    Public Class Directories

        ''' <summary>
        ''' Built once from the executing assembly's file location and shared by every Directories
        ''' instance.
        ''' </summary>
        Public Shared ReadOnly Property ExecutingDirectory As Data.Dir
            Get
                If mExecutingDirectory Is Nothing Then mExecutingDirectory = New Data.Dir(BaseAssembly.FileId)
                Return mExecutingDirectory
            End Get
        End Property

        ''' <summary>
        ''' Tries, in order, the folder from Parent("Temp") applied to local application data, then
        ''' roaming application data, then the TEMP environment variable. Any exception goes
        ''' straight to the TEMP variable.
        ''' </summary>
        Public Shared ReadOnly Property TempDir As Data.Dir
            Get
                Try
                    Dim dir As New Data.Dir(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
                    dir = dir.Parent("Temp")
                    If dir.Exists Then Return dir
                    dir = New Data.Dir(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
                    If dir.Exists Then Return dir
                    Return New Data.Dir(Environment.GetEnvironmentVariable("Temp"))
                Catch ex As Exception
                    Return New Data.Dir(Environment.GetEnvironmentVariable("Temp"))
                End Try
            End Get
        End Property

        Private Shared mExecutingDirectory As Data.Dir

        Public ReadOnly Property ExecutingDir As Data.Dir
            Get
                Return ExecutingDirectory
            End Get
        End Property
        Private mDataDirectory() As Data.Dir
        Public ReadOnly Property DataDirectory() As Data.Dir()
            Get
                ' With no directories given, this falls back to a single entry holding the
                ' executing directory. DataDirCount still reports 0 in that case, because only the
                ' constructor sets it.
                If mDataDirectory Is Nothing Then
                    ReDim Preserve mDataDirectory(0)
                    mDataDirectory(0) = ExecutingDirectory
                End If
                Return mDataDirectory
            End Get
        End Property
        Private mDataDirCount As Integer
        Public ReadOnly Property DataDirCount As Integer
            Get
                Return mDataDirCount
            End Get
        End Property
        Public Shared ReadOnly Property MyDocuments As Data.Dir
            Get
                ' A trailing backslash is added to the special-folder path.
                Return New Data.Dir(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\")
            End Get
        End Property

        Public Shared ReadOnly Property LocalApplicationData As Data.Dir
            Get
                Return New Data.Dir(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\")
            End Get
        End Property

        Public Sub New(DataDirectories() As Data.Dir)
            If DataDirectories IsNot Nothing Then
                mDataDirectory = DataDirectories
                mDataDirCount = DataDirectories.Length
            End If
        End Sub
    End Class

    Public Sub New()
        Me.New("", "", "")
    End Sub
    Public Sub New(Id As String, Name As String, Description As String)
        ' The executing directory becomes the only data directory.
        Init(Id, Name, Description, {Directories.ExecutingDirectory})
    End Sub
    Public Sub New(Id As String, Name As String, Description As String, DataDirectories() As Data.Dir)
        Init(Id, Name, Description, DataDirectories)
    End Sub
    Private Sub Init(Id As String, Name As String, Description As String, DataDirectories As Data.Dir())
        ' When validation fails, nothing is assigned: Directory stays Nothing and Id and Name
        ' resolve to the assembly name.
        If Not Data.Licenser.Validate() Then Return
        Me.Id = Id
        Me.Name = Name
        Me.Description = Description
        Directory = New Directories(DataDirectories)
    End Sub

    Private mId As String
    Public Property Id As String
        Get
            ' An empty or Nothing value counts as unset, so assigning "" restores the
            ' assembly-name fallback on the next read.
            If mId = "" Then mId = BaseAssembly.Name
            Return mId
        End Get
        Set(value As String)
            mId = value
        End Set
    End Property
    Private mName As String
    Public Property Name As String
        Get
            If mName = "" Then mName = BaseAssembly.Name
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
    Private mShortName As String
    Public Property ShortName As String
        Get
            ' Falls back to Name, which may itself fall back to the assembly name.
            If mShortName = "" Then mShortName = Name
            Return mShortName
        End Get
        Set(value As String)
            mShortName = value
        End Set
    End Property
    Private mDescription As String
    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property

    Public Class BaseAssembly
        ''' <summary>
        ''' GetExecutingAssembly returns the assembly holding this code, so Name and FileId describe
        ''' that assembly.
        ''' </summary>
        Public Shared ReadOnly Property ExeAssembly As System.Reflection.Assembly
            Get
                Return System.Reflection.Assembly.GetExecutingAssembly
            End Get
        End Property
        Public Shared ReadOnly Property Name As String
            Get
                Return ExeAssembly.GetName.Name
            End Get
        End Property
        Public Shared ReadOnly Property FileId As Data.FileId
            Get
                Return New Data.FileId(ExeAssembly.Location)
            End Get
        End Property

        End Class
    ''' <summary>
    ''' A name-to-value map of the command line, where element 0 is the executable path.
    ''' </summary>
    Public Class CommandLineArgs
        Inherits System.Collections.Generic.Dictionary(Of String, String)

        ''' <summary>
        ''' The position follows the enumeration order of Keys. An index at or beyond Count returns
        ''' an empty string.
        ''' </summary>
        Default Public Shadows Property Item(Index As Integer) As String
            Get
                Dim x As Integer
                If Index < Me.Count Then
                    For Each key As String In Keys
                        If x.Equals(Index) Then Return MyBase.Item(key)
                        x += 1
                    Next
                End If
                Return String.Empty
            End Get
            Set(Value As String)
                Dim x As Integer
                If Index < Me.Count Then
                    For Each key As String In Keys
                        If x.Equals(Index) Then
                            MyBase.Item(key) = Value
                            Return
                        End If
                        x += 1
                    Next
                End If
                ' Setting past the end adds an entry keyed by the index text. For example, with
                ' Count 2, setting Item(5) adds key "5". Add throws if that key already exists.
                Add(Index.ToString, Value)
            End Set
        End Property

        Default Public Shadows Property Item(Key As String) As String
            Get
                For Each k As String In Keys
                    ' Keys are compared case-insensitively by lowercasing both sides. A missing
                    ' key returns an empty string.
                    If k.ToLower.Equals(Key.ToLower) Then
                        Return MyBase.Item(k)
                    End If
                Next
                Return String.Empty
            End Get
            Set(Value As String)
                For Each k As String In Keys
                    If k.ToLower.Equals(Key.ToLower) Then
                        MyBase.Item(k) = Value
                        Return
                    End If
                Next
                ' With no case-insensitive match, the key is added with the casing the caller
                ' gave.
                Add(Key, Value)
            End Set
        End Property

        Public Sub New()
            ' Each argument is split at its first "="; an argument without a name is keyed by the
            ' current count. For example, {"app.exe", "/x", "Debug=true"} gives "0"→"app.exe",
            ' "1"→"/x" and "Debug"→"true". A name that repeats makes Add throw ArgumentException.
            For Each item As String In Environment.GetCommandLineArgs()
                If item > "" Then
                    Dim Name As String = String.Empty
                    Dim pos As Int16 = item.IndexOf("=")
                    If pos >= 0 Then
                        Name = item.Substring(0, pos)
                        item = item.Substring(pos + 1)
                    End If
                    If Name = String.Empty Then Name = Count.ToString
                    Add(Name, item)
                End If
            Next
        End Sub

        Public ReadOnly Property HasArgs As Boolean
            Get
                ' The executable path is always the first element, so more than one entry means
                ' the user passed something.
                Return Count > 1
            End Get
        End Property

        Public ReadOnly Property DebugMode As Boolean
            Get
                ' The Debug value is compared to "true" ignoring case. A missing key gives an
                ' empty string and so False.
                If HasArgs Then Return Item("Debug").ToLower = "true"
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Scans the raw arguments rather than the parsed map and needs a whole-argument match
        ''' ignoring case, so "$dev" matches "$Dev" but "$Dev=1" does not.
        ''' </summary>
        Public ReadOnly Property ContainsTerm(Term As String) As Boolean
            Get
                For Each _Term As String In Environment.GetCommandLineArgs
                    If _Term > "" Then
                        If _Term.ToLower = Term.ToLower Then Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public Shadows Function GetValue(Name As String) As String
            For Each key As String In Keys
                If key.ToLower.Equals(Name.ToLower) Then Return MyBase.Item(key)
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' Returns the raw arguments, including the executable path, joined by CRLF.
        ''' </summary>
        Public Shadows Function ToString() As String
            Dim Result As String = String.Empty
            For Each item As String In Environment.GetCommandLineArgs
                If Result > String.Empty Then Result &= vbCrLf
                Result &= item
            Next
            Return Result
        End Function
    End Class
    Public Directory As Directories
    ''' <summary>
    ''' Created on the first Args read and shared by all callers.
    ''' </summary>
    Private Shared mArgs As CommandLineArgs
    Public Shared ReadOnly Property Args As CommandLineArgs
        Get
            If mArgs Is Nothing Then mArgs = New CommandLineArgs
            Return mArgs
        End Get
    End Property

#Region " Procedures "

    Public Sub Quit()
        Try
            ' Abort raises ThreadAbortException on the calling thread. The empty handler also
            ' swallows whatever exception Abort throws.
            Threading.Thread.CurrentThread.Abort()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ExitRun()
        ' Asks all message loops to close and then returns to the caller. It does not end the
        ' process at once.
        Windows.Forms.Application.Exit()
    End Sub

    Public Shared ReadOnly Property ExeLongName As String
        Get
            Return Windows.Forms.Application.ExecutablePath
        End Get
    End Property
    Public Shared ReadOnly Property Version As FileVersionInfo
        Get
            ' Reads the version resource from the executable file on every access.
            Return FileVersionInfo.GetVersionInfo(ExeLongName)
        End Get
    End Property
    Public Shared Property WaitCursor As Boolean
        Get
            Return Windows.Forms.Cursor.Current.Equals(Windows.Forms.Cursors.WaitCursor)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            Else
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the cursor state from before the change, so a caller can restore it later: old =
    ''' WaitCursor(True), then WaitCursor = old.
    ''' </summary>
    Public Shared ReadOnly Property WaitCursor(SetWait As Boolean) As Boolean
        Get
            Dim result As Boolean = Windows.Forms.Cursor.Current.Equals(Windows.Forms.Cursors.WaitCursor)
            Windows.Forms.Cursor.Current = If(SetWait, Windows.Forms.Cursors.WaitCursor, Windows.Forms.Cursors.Default)
            Return result
        End Get
    End Property

    Public Property Priority As ProcessPriorityClass
        Get
            ' Reads and writes the priority class of the running process through a fresh Process
            ' object on each access.
            Return Process.GetCurrentProcess().PriorityClass
        End Get
        Set(ByVal Value As ProcessPriorityClass)
            Process.GetCurrentProcess().PriorityClass = Value
        End Set
    End Property
    Public Shared ReadOnly Property BinDir As Data.Dir
        Get
            Return Directories.ExecutingDirectory
        End Get
    End Property
    ''' <summary>
    ''' The deadline is fixed at construction as Now plus Seconds, and Elapsed compares the clock to
    ''' it.
    ''' </summary>
    Public Class WaitFor
        Private Seconds As Double
        Private ElapseTime As Date
        Public Sub New(Seconds As Double)
            Me.Seconds = Seconds
            ElapseTime = Now.AddSeconds(Seconds)
        End Sub
        Public ReadOnly Property Elapsed As Boolean
            Get
                Return Now >= ElapseTime
            End Get
        End Property
        Public Sub Wait()
            Do
                ' Each pass sleeps the whole duration. For example, WaitFor(1.5) sleeps 1500 ms,
                ' which normally passes the deadline in one pass. A wait started late still sleeps
                ' the full time at least once.
                Threading.Thread.Sleep(CInt(Seconds * 1000))
            Loop Until Elapsed
        End Sub
        Public Shared Sub Wait(Seconds As Double)
            Dim waiter As New WaitFor(Seconds)
            waiter.Wait()
        End Sub
        Public Sub WaitWithEvents()
            Do
                ' Polls every 10 ms and pumps the message queue, so the UI stays responsive. Event
                ' handlers can run re-entrantly during the wait.
                Threading.Thread.Sleep(10)
                Windows.Forms.Application.DoEvents()
            Loop Until Elapsed
        End Sub
        Public Shared Sub WaitWithEvents(Seconds As Double)
            Dim waiter As New WaitFor(Seconds)
            waiter.WaitWithEvents()
        End Sub
    End Class
#End Region

End Class
End Namespace
