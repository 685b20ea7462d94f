' Wraps one file path, held as LongName, with checks, size and time queries, copy, move, rename
' and delete, text and binary content, file dialogs that remember folder and filter, process
' start, access rules and Deflate compression. Long paths of 260 characters or more go to kernel32
' calls with the \\?\ prefix, while shorter ones use System.IO. Delete, HasDeleteFile and
' CreateDeleteFile share a marker file named ShortName plus ".$Delete", which records a failed
' deletion so that a later call retries it. Many members catch errors and leave the message in
' LastErr. Option Compare Text makes string operators and string Select Case case-insensitive
' here.
Option Compare Text

Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Security.Permissions
Imports System.Security.Principal
Imports System.Text

Namespace NorlaRix.Data
    ''' <summary>
    ''' Every member works on LongName, and an instance holds no open handle between calls except
    ''' the stream pair used by the sequential GetBinary. Dispose closes that pair. Two instances
    ''' for the same path are independent objects, so state such as LastErr, Tag or an open
    ''' GetBinary read is not shared between them.
    ''' </summary>
    Public Class File
        Inherits FileId
        Implements IDisposable

        ''' <summary>
        ''' Holds the message of the last caught exception. Members set it instead of throwing, and
        ''' only the Content getter's temporary-copy fallback resets it, so it may describe an
        ''' earlier call. FileDo puts it in front of the path in its messages.
        ''' </summary>
        Public LastErr As String
        ''' <summary>
        ''' Free slot for the caller's own data; Dispose sets it to Nothing.
        ''' </summary>
        Public Tag As Object

        Public Shared DefaultText As String = [To].Language("Datei", "File", "File")
        Public Shared ErrorSaveText As String = [To].Language("Fehler beim Speichern der Datei", "Errore salvando il file", "File save error")
        ''' <summary>
        ''' Name of the root box of a settings file.
        ''' </summary>
        Public Const c_Settings As String = "Settings"

#Region "Declare for Kernel32"
        ''' <summary>
        ''' Receives the find data that FileFirstFile fills in, with CharSet.Unicode selecting the
        ''' wide-character entry point to match the Unicode paths. FileExistsKernel only looks at
        ''' the returned handle and never reads these fields.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
        Public Structure WIN32_FIND_DATA
            Public dwFileAttributes As UInteger
            Public ftCreationTime As Long
            Public ftLastAccessTime As Long
            Public ftLastWriteTime As Long
            Public nFileSizeHigh As UInteger
            Public nFileSizeLow As UInteger
            Public dwReserved0 As UInteger
            Public dwReserved1 As UInteger
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
            Public cFileName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)>
            Public cAlternateFileName As String
        End Structure

        ''' <summary>
        ''' MoveFileEx flag that lets the move replace a file already present at the target path.
        ''' </summary>
        Private Const MOVEFILE_REPLACE_EXISTING As Integer = &H1
        ''' <summary>
        ''' SetLastError:=True on these imports is what lets Marshal.GetLastWin32Error, used in
        ''' MoveFileKernel and GetLastExceptionKernel, read the error code of the call just made.
        ''' </summary>
        <DllImport("kernel32.dll", SetLastError:=True)>
        Private Shared Function GetLastError() As Int32
        End Function
        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function MoveFileEx(ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal dwFlags As Int32) As Boolean
        End Function
        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function FindFirstFile(ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As IntPtr
        End Function
        <DllImport("kernel32.dll", SetLastError:=True)>
        Private Shared Function FindClose(ByVal hFindFile As IntPtr) As Boolean
        End Function
        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function DeleteFile(ByVal lpFileName As String) As Boolean
        End Function
        ''' <summary>
        ''' bFailIfExists False makes CopyFile overwrite an existing target, True makes it fail
        ''' instead.
        ''' </summary>
        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function CopyFile(ByVal lpExistingFileName As String,
                                         ByVal lpNewFileName As String,
                                         ByVal bFailIfExists As Boolean) As Boolean
        End Function
#End Region

#Region "Long filename on Windows (updated to work with long paths as well)"
        Sub New(ByVal FileName As String)
            MyBase.New(FileName)
        End Sub

        ''' <summary>
        ''' Only the LongName of the other FileId is taken over; the new object is built from that
        ''' path alone.
        ''' </summary>
        Sub New(ByVal FileId As FileId)
            MyBase.New(FileId.LongName)
        End Sub

        Public ReadOnly Property Exists() As Boolean
            Get
                ' Below 260 characters System.IO answers. Longer names are checked by
                ' FileExistsKernel with the \\?\ prefix, which lets Windows accept paths past the
                ' usual length limit. Example: a 300-character path is passed as \\?\ followed by
                ' the path.
                If LongName.Length < 260 Then
                    Return IO.File.Exists(LongName)
                Else
                    Return FileExistsKernel("\\?\" & LongName)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Wraps the error code of the latest platform call made with SetLastError, so it has to
        ''' run right after the failing kernel32 call, before another such call replaces the code.
        ''' </summary>
        Public Shared Function GetLastExceptionKernel() As Exception
            Return New Win32Exception(Marshal.GetLastWin32Error)
        End Function

        ''' <summary>
        ''' Tries an in-place move that replaces the target. If MoveFileEx fails with code 17, the
        ''' file is copied and the source deleted, and the delete's outcome is returned. Any other
        ''' failure, or a failed copy, ends the function with False.
        ''' </summary>
        Private Shared Function MoveFileKernel(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
            If MoveFileEx(sourcePath, destinationPath, MOVEFILE_REPLACE_EXISTING) Then
                Return True
            Else
                ' Read at once, because the CopyFile and DeleteFile calls below would overwrite
                ' the thread's last error code.
                Dim err As Integer = Marshal.GetLastWin32Error
                If err = 17 AndAlso CopyFileKernel(sourcePath, destinationPath) Then
                    Return DeleteFileKernel(sourcePath)
                Else
                    Dim ex As Exception = New Win32Exception(err)
                End If
            End If
        End Function

        ''' <summary>
        ''' Existence test that accepts \\?\ paths. Any find handle means something matched, and the
        ''' handle is closed at once. FindFirstFile also matches directories, so a folder with that
        ''' name counts as existing too.
        ''' </summary>
        Public Shared Function FileExistsKernel(ByVal filePath As String) As Boolean
            Dim findData As New WIN32_FIND_DATA
            Dim handle As IntPtr = FindFirstFile(filePath, findData)
            ' -1 is the invalid handle value FindFirstFile returns when nothing matches. Comparing
            ' through ToInt64 gives the same test in 32-bit and 64-bit processes.
            If handle.ToInt64 = CType(-1, Long) Then Return False
            FindClose(handle)
            Return True
        End Function

        Private Shared Function DeleteFileKernel(ByVal longFilePath As String) As Boolean
            Return DeleteFile(longFilePath)
        End Function


        ''' <summary>
        ''' failIfExists defaults to False, so callers that omit it overwrite an existing target.
        ''' </summary>
        Private Shared Function CopyFileKernel(ByVal sourcePath As String, ByVal destinationPath As String, Optional ByVal failIfExists As Boolean = False) As Boolean
            Return CopyFile(sourcePath, destinationPath, failIfExists)
        End Function
#End Region

#Region "Länge und Datum"
        ''' <summary>
        ''' Byte size taken from a fresh FileInfo and narrowed to Integer. A missing file makes the
        ''' getter fall through and return 0. A file larger than Integer.MaxValue bytes makes the
        ''' narrowing throw, which is caught and also gives 0.
        ''' </summary>
        Public ReadOnly Property Length() As Integer  'ByTe
            Get
                Try
                    With FileInfo
                        If .Exists Then
                            Return .Length
                        End If
                    End With
                Catch ex As Exception

                End Try
            End Get
        End Property

        ''' <summary>
        ''' On Windows NT platforms the value comes from FileInfo.LastWriteTime, elsewhere from VB's
        ''' FileDateTime. A missing file or any error returns DateTime.MinValue, the default, and
        ''' Verify takes that value as an unreadable time.
        ''' </summary>
        Property LastTime() As DateTime
            Get
                Try
                    With FileInfo
                        If .Exists Then
                            If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
                                Return .LastWriteTime
                            Else
                                Return FileDateTime(.FullName)
                            End If
                        End If
                    End With
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal Value As DateTime)
                With FileInfo
                    If .Exists Then
                        ' Setting the time takes effect only for an existing file, and errors go
                        ' to LastErr.
                        Try
                            .LastWriteTime = Value
                        Catch ex As Exception
                            LastErr = ex.Message
                        End Try
                    End If
                End With
            End Set
        End Property

        ''' <summary>
        ''' Always reports kilobytes with two decimals, e.g. 1536 bytes gives 1.50 KB, with group
        ''' and decimal marks from the current culture. A missing file returns Nothing.
        ''' </summary>
        Public ReadOnly Property LengthKB() As String
            Get
                Try
                    With FileInfo
                        If .Exists Then
                            Return Format(.Length / 1024, "#,0.00 KB")
                        End If
                    End With
                Catch ex As Exception

                End Try
            End Get
        End Property

        ''' <summary>
        ''' Same unit choice as ToLenghtText, but a missing file or an error gives an empty string
        ''' rather than Nothing.
        ''' </summary>
        Public ReadOnly Property LengthText() As String
            Get
                Try
                    With FileInfo
                        If .Exists Then
                            Return ToLenghtText(.Length)
                        End If
                    End With
                Catch ex As Exception

                End Try
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Picks the unit from three thresholds, 1024, 1024² and 1024³. Examples: 500 gives "500
        ''' Bytes", 2048 gives "2.00 KB", 5,242,880 gives "5.00 MB", and 3,221,225,472 gives "3.00
        ''' GB". Bytes are shown without decimals, the larger units with two.
        ''' </summary>
        Public Shared Function ToLenghtText(Length As Long) As String
            Select Case Length
                Case Is < 1024
                    Return Length.ToString & " Bytes"
                Case Is < 1024 * 1024
                    Return Format(Length / 1024, "#,0.00 KB")
                Case Is < 1024 * 1024 * 1024
                    Return Format(Length / (1024 * 1024), "#,0.00 MB")
                Case Else
                    Return Format(Length / (1024 * 1024 * 1024), "#,0.00 GB")
            End Select
        End Function
#End Region

#Region "Delete-File"
        ''' <summary>
        ''' True only while HasDeleteFile runs its own Delete call, so that Delete skips the marker
        ''' check and does not enter HasDeleteFile again.
        ''' </summary>
        Private OnHasDelete As Boolean
        ''' <summary>
        ''' Looks for the marker ShortName &amp; ".$Delete" in the same folder. If it is there, this
        ''' file is deleted and, only when that works, the marker as well, and the result is True
        ''' even when the file could not be removed. A file for which IsExt(".$Delete") holds also
        ''' returns True. With no marker the result is False.
        ''' </summary>
        Public Function HasDeleteFile() As Boolean
            If IsExt(".$Delete") = False Then
                Dim DeleteFile As File = Me.Dir.File(Me.ShortName & ".$Delete")
                If DeleteFile.Exists Then
                    OnHasDelete = True
                    If Me.Delete() Then
                        DeleteFile.Delete()
                    End If
                    OnHasDelete = False
                    Return True
                End If
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Leaves the marker that HasDeleteFile later acts on, holding the text "$Delete", unless a
        ''' marker already exists. Files with extension ldb never get a marker. Errors are dropped,
        ''' since Delete calls this from its failure paths.
        ''' </summary>
        Private Sub CreateDeleteFile()
            Try
                If Ext.ToLower = "ldb" Then
                    Exit Sub
                End If
                Dim DeleteFile As File = Me.Dir.File(Me.ShortName & ".$Delete")
                If DeleteFile.Exists = False Then
                    DeleteFile.Content = "$Delete"
                End If
            Catch ex As Exception

            End Try
        End Sub
#End Region

#Region "Operators"
        ''' <summary>
        ''' = and &lt;&gt; compare full paths ignoring case, and two Nothing operands count as
        ''' equal, so "f = Nothing" works as a null test.
        ''' </summary>
        Public Shared Operator =(ByVal File1 As File, ByVal File2 As File) As Boolean
            Return Compare(File1, File2)
        End Operator

        Public Shared Operator <>(ByVal File1 As File, ByVal File2 As File) As Boolean
            Return Not Compare(File1, File2)
        End Operator

        Private Shared Function Compare(ByVal File1 As File, ByVal File2 As File) As Boolean
            If File1 Is Nothing AndAlso File2 Is Nothing Then
                Return True
            ElseIf File1 Is Nothing Then
                Return False
            ElseIf File2 Is Nothing Then
                Return False
            Else
                ' ToLower keeps the comparison case-insensitive on its own; e.g. C:\A.txt and
                ' c:\a.TXT are equal. Different spellings of one location, such as a relative and
                ' a full path, still compare unequal.
                Return File1.LongName.ToLower = File2.LongName.ToLower
            End If
        End Function
#End Region

#Region "Dateiinformationen"
        ''' <summary>
        ''' Reads the type description from HKEY_CLASSES_ROOT in two steps: the default value of the
        ''' extension's key names a class key, and that key's default value is the description. A
        ''' missing extension, a missing key or any error gives an empty string.
        ''' </summary>
        Public ReadOnly Property TypeText() As String
            Get
                Try
                    Dim Permission As New RegistryPermission(RegistryPermissionAccess.Read, "\\HKEY_CLASSES_ROOT")
                    Dim Rootkey As RegistryKey = Microsoft.Win32.Registry.ClassesRoot
                    Dim ext As String = FileInfo.Extension.ToLower
                    ' x > "" is this file's test for a non-empty string; with Option Compare Text
                    ' an empty or Nothing string never compares greater.
                    If ext > String.Empty Then
                        Dim extkey As RegistryKey = Rootkey.OpenSubKey(ext)
                        If Not extkey Is Nothing Then
                            Dim Verweis As String = extkey.GetValue(String.Empty)
                            If Verweis > "" Then
                                ' If the named class key does not exist, OpenSubKey returns
                                ' Nothing, the call on it throws, and the catch turns that into an
                                ' empty string.
                                Return Rootkey.OpenSubKey(Verweis).GetValue(String.Empty)
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Builds a new FileInfo on every access, so each read reflects the disk at that moment,
        ''' and IsReadOnly's getter builds two. GetFullPath resolves a relative LongName against the
        ''' process current directory. An invalid path returns Nothing and sets LastErr.
        ''' </summary>
        Public ReadOnly Property FileInfo() As System.IO.FileInfo
            Get
                Try
                    Return New System.IO.FileInfo(IO.Path.GetFullPath(LongName))
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Handles any pending marker first, then keeps changing the name through IncrName until
        ''' Delete reports success, which happens as soon as the current name is free or the file
        ''' there could be removed. The instance may therefore end up with a different LongName.
        ''' </summary>
        Public Sub PrepareFileNameForSave()
            HasDeleteFile()
            Do Until Delete()
                IncrName(True)
            Loop
        End Sub

        ''' <summary>
        ''' Reads the version resource through FileVersionInfo; a missing file or error gives
        ''' Nothing and sets LastErr.
        ''' </summary>
        Public ReadOnly Property Version As FileVersionInfo
            Get
                Try
                    Return FileVersionInfo.GetVersionInfo(LongName)
                Catch ex As Exception
                    LastErr = ex.Message
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Two parts when the build part is 0, three otherwise: 5.2.0 gives "5.2", 5.2.7 gives
        ''' "5.2.7". There is no catch here, so when Version is Nothing the With block throws to the
        ''' caller.
        ''' </summary>
        Public ReadOnly Property VersionText() As String
            Get
                With Version
                    If .ProductBuildPart = 0 Then
                        Return .ProductMajorPart & "." & .ProductMinorPart
                    Else
                        Return .ProductMajorPart & "." & .ProductMinorPart & "." & .ProductBuildPart
                    End If
                End With
            End Get
        End Property
#End Region

#Region "ToClipBoard"
        ''' <summary>
        ''' Puts just this file on the clipboard through a one-item Files list. Effect is handed to
        ''' SetFiles, and Quit is called after the files are set.
        ''' </summary>
        Public Sub ToClipBoard(ByVal Effect As ClipBoard.FilesSetDropDownEffects)
            Dim CParent As New ClipBoard
            Dim Files As New Files
            Files.Add(Me)
            CParent.SetFiles(Files, Effect)
            CParent.Quit()
        End Sub
#End Region

#Region "Override"
        Public Overrides Function ToString() As String
            Return LongName
        End Function
#End Region

#Region "Eigenschaften"
        ''' <summary>
        ''' Default indexed property, so f(other) reads as a comparison through the = operator
        ''' above: same path ignoring case. A Nothing argument gives False.
        ''' </summary>
        Default Public ReadOnly Property [Equals](ByVal File As File) As Boolean
            Get
                Return (File = Me)
            End Get
        End Property

        ' Auf Null gesetzt
        Public Overloads ReadOnly Property IsEmpty() As Boolean
            Get
                ' True when the base reports empty, when the file does not exist, when its length
                ' is 0, or when reading the length fails. Only an existing file with content gives
                ' False, and GetString and Content return an empty string in every other case.
                If MyBase.IsEmpty Then
                    Return True
                ElseIf Exists() Then
                    Try
                        Return (FileInfo.Length = 0)
                    Catch ex As Exception
                        LastErr = ex.Message
                        Return True
                    End Try
                Else
                    Return True
                End If
            End Get
        End Property

        Public Property IsReadOnly As Boolean
            Get
                If Not FileInfo Is Nothing Then
                    ' ReadOnly is the lowest attribute bit with value 1, so an odd attribute value
                    ' means read-only. Example: ReadOnly plus Archive is 33, odd, so True; Archive
                    ' alone is 32, so False. Without a FileInfo the getter returns False.
                    Return CType(FileInfo.Attributes, Integer) Mod 2 = 1
                End If
            End Get
            Set(ByVal value As Boolean)
                Try
                    With FileInfo
                        If value = True Then
                            ' Adding or subtracting 1 flips only the ReadOnly bit when the current
                            ' state is checked first; adding 1 to an odd value would instead carry
                            ' into the Hidden bit, value 2. Setting Attributes on the FileInfo
                            ' writes the change to the file.
                            If Not IsReadOnly Then .Attributes = .Attributes + 1
                        Else
                            If IsReadOnly Then .Attributes = .Attributes - 1
                        End If
                    End With
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            End Set
        End Property
#End Region

#Region "Rolling Logfile"
        Private mLogFile As LogFile
        ''' <summary>
        ''' Created on first access and kept for the life of the instance; Dispose drops the
        ''' reference.
        ''' </summary>
        Public ReadOnly Property LogFile() As LogFile
            Get
                If mLogFile Is Nothing Then
                    mLogFile = New LogFile(Me)
                End If
                Return mLogFile
            End Get
        End Property
#End Region

#Region "FileDo"
        Private mDo As FileDo
        ''' <summary>
        ''' Created on first access and bound to this instance, so its messages always show this
        ''' file's current LongName and LastErr.
        ''' </summary>
        Public ReadOnly Property [Do]() As FileDo
            Get
                If mDo Is Nothing Then
                    mDo = New FileDo(Me)
                End If
                Return mDo
            End Get
        End Property

        ''' <summary>
        ''' Groups the user messages about one file. Each message ends with the path, preceded by
        ''' LastErr and [Get].TwoLines when an error is recorded, as GetValueText builds it.
        ''' </summary>
        Public Class FileDo
            Private ReadOnly File As File

            Public Sub New(ByVal File As File)
                Me.File = File
            End Sub

            Public Sub CanNotDeleteMsg()
                cc.Do.Msg([To].Language("Die Datei kann nicht gelöscht werden", "Impossibile cancellare il file", "Unable to delete the file"), GetValueText())
            End Sub

            Public Sub CanNotMoveMsg()
                cc.Do.Msg([To].Language("Die Datei kann nicht verschoben werden", "Impossibile spostare il file", "Unable to move the file"), GetValueText)
            End Sub

            Public Sub CanNotCopyMsg()
                cc.Do.Msg([To].Language("Die Datei kann nicht kopiert werden", "Impossibile copiare il file", "Unable to copy the file"), GetValueText)
            End Sub

            Public Sub DoesNotExistMsg()
                cc.Do.Msg([To].Language("Die Datei existiert nicht oder ist leer", "Il file non esiste o è vuoto", "The file does not exist or is empty"), GetValueText)
            End Sub

            Public Sub CanNotCreateMsg()
                cc.Do.Msg([To].Language("Die Datei kann nicht angelegt werden", "Impossibile creare il file", "Unable to create the file"), GetValueText)
            End Sub

            ''' <summary>
            ''' True only when the user answers Yes. The question shows the file's Name rather than
            ''' its full path.
            ''' </summary>
            Public Function AskIfOverwriteFile() As Boolean
                Return cc.Do.Msg([To].Language("Die Datei existiert bereits. Möchten Sie sie ersetzen?", "Il file è già esiste. Sostituirlo?", "The file already exists. Overwrite it?") & [Get].TwoLines & File.Name, MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            End Function

            Public Sub CanPasteMsg()
                cc.Do.Msg([To].Language("Die Datei befinded sich in der Zwischenablage und kann in einen Ordner eingefügt werden", "Il file si trova negli appunti e può essere incollato in una cartella", "The file is on the clipboard and can be pasted into a folder"), GetValueText)
            End Sub

            Private Function GetValueText() As String
                ' Only a recorded error goes in front of the path; with an empty LastErr the text
                ' is the path alone.
                If File.LastErr > String.Empty Then
                    Return File.LastErr & [Get].TwoLines & File.LongName
                Else
                    Return File.LongName
                End If
            End Function

            ''' <summary>
            ''' Does nothing while LastErr is empty, so it can be called after any operation.
            ''' </summary>
            Public Sub LastErrMsg()
                If File.LastErr > "" Then
                    cc.Do.Msg(File.LongName, File.LastErr)
                End If
            End Sub
        End Class
#End Region

#Region "Open/Save as Dialog with Layout memorized"
        ''' <summary>
        ''' Builds a filter for the chosen type plus an all-files entry, starts from the file stored
        ''' under FileLayoutKey or, when none is stored, from FileDefaultName on the desktop, and
        ''' shows the save dialog. On OK the chosen file and the filter index are stored under
        ''' FileLayoutKey and FileLayoutKey &amp; ".Filter", so the next call opens where the user
        ''' left off. Cancel gives Nothing.
        ''' </summary>
        Public Shared Function GetDefaultSaveAsFile(Title As String, FileDefaultName As String, FileLayoutKey As String, FilterItemType As FileFilterItemTypes) As File
            If Title = "" Then
                Title = [To].Language("Speicherort auswählen", "Scelta file per salvare", "Choose file to save")
            End If
            Dim Filter As New FileFilter()
            ' A type without a Case here adds no entry of its own, leaving only the all-files
            ' entry added below.
            Select Case FilterItemType
                Case FileFilterItemTypes.Text
                    Filter.Add(New TextFilterItem())
                Case FileFilterItemTypes.Csv
                    Filter.Add(New CsvFilterItem())
                Case FileFilterItemTypes.Excel
                    Filter.Add(New ExcelFilterItem())
                ' This type offers two entries, the newer format listed first.
                Case FileFilterItemTypes.Excel97_2010
                    Filter.Add(New Excel2010FilterItem())
                    Filter.Add(New Excel97FilterItem())
                Case FileFilterItemTypes.Excel2010
                    Filter.Add(New Excel2010FilterItem())
                Case FileFilterItemTypes.Excel97
                    Filter.Add(New Excel97FilterItem())
                Case FileFilterItemTypes.ExcelAll
                    Filter.Add(New ExcelAllFilterItem())
                Case FileFilterItemTypes.Images
                    Filter.Add(New ImagesFilterItem())
                Case FileFilterItemTypes.Office
                    Filter.Add(New OfficeFilterItem())
                Case FileFilterItemTypes.Pdf
                    Filter.Add(New PdfFilterItem())
                Case FileFilterItemTypes.Xml
                    Filter.Add(New XmlFilterItem())
                Case FileFilterItemTypes.PowerPoint
                    Filter.Add(New PowerPointFilterItem())
                Case FileFilterItemTypes.Word
                    Filter.Add(New WordFilterItem())
            End Select
            Filter.AddAllFilesItem()
            ' A save target does not have to exist yet.
            Filter.IsCheckFileExists = False
            Dim File As File = My.LayoutMaster.FileValue(FileLayoutKey)
            If File Is Nothing Then
                File = Dir.SpecialDirs.DesktopDirectory.File(FileDefaultName)
            Else
                ' The filter index is restored only when a file was stored, because both are
                ' written together below.
                Filter.FilterIndex = My.LayoutMaster.IntegerValue(FileLayoutKey & ".Filter")
            End If
            ' This goes through the instance SaveAs, so when the start file exists and the user
            ' picks a different path, that file is copied to the new path before it is returned.
            File = File.SaveAs(Title, Filter).File
            If Not File Is Nothing Then
                My.LayoutMaster.FileValue(FileLayoutKey) = File
                My.LayoutMaster.IntegerValue(FileLayoutKey & ".Filter") = Filter.FilterIndex
                Return File
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function GetDefaultSaveAsFile(LayoutKey As String, DefaultName As String, FilterText As String, AddAllFilesItem As Boolean) As File
            Return GetDefaultSaveAsFile(LayoutKey, DefaultName, FilterText, AddAllFilesItem)
        End Function

        ''' <summary>
        ''' Same as the open variant below, but with IsForSave True so GetDefaultFile shows the save
        ''' dialog.
        ''' </summary>
        Public Shared Function GetDefaultSaveAsFile(LayoutKey As String, DefaultName As String, FilterText As String, FilterExt As String, AddAllFilesItem As Boolean) As File
            Return GetDefaultFile(True, LayoutKey, DefaultName, FilterText, FilterExt, AddAllFilesItem)
        End Function

        Public Function OpenFile() As File
            Return OpenFile("")
        End Function

        ''' <summary>
        ''' AddExtension is stored on the filter and later copied to the dialog by the FileFilter
        ''' overload.
        ''' </summary>
        Public Function OpenFile(Filter As String, Optional AddExtension As Boolean = True) As File
            Dim FileFilter As New FileFilter(Filter)
            FileFilter.IsAddExtention = AddExtension
            Return OpenFile(FileFilter)
        End Function

        ''' <summary>
        ''' Shows an open dialog seeded with this file's name, extension and folder. On OK this
        ''' instance takes the chosen path as its LongName and is returned, and the chosen filter
        ''' index is written into Filter for the caller to keep; cancel or error gives Nothing.
        ''' </summary>
        Public Function OpenFile(Filter As FileFilter) As File
            Try
                Dim FOF As New OpenFileDialog
                With FOF
                    If Filter Is Nothing Then
                        Filter = New FileFilter
                        Filter.AddAllFilesItem()
                    End If
                    .AddExtension = Filter.IsAddExtention
                    .CheckFileExists = Filter.IsCheckFileExists
                    .CheckPathExists = Filter.IsCheckPathExists
                    .DefaultExt = Me.Ext
                    .DereferenceLinks = True
                    .FileName = Me.Name
                    .InitialDirectory = Me.Path

                    Try
                        ' A filter without entries is not applied. A malformed filter string makes
                        ' the dialog setter throw; that is recorded in LastErr and the dialog
                        ' still opens.
                        If Filter.Count <> 0 Then
                            .Filter = Filter.Filter
                            .FilterIndex = Filter.FilterIndex
                        End If
                    Catch ex As Exception
                        LastErr = ex.Message
                    End Try

                    ' Saved before the dialog and put back after OK, because the dialog can change
                    ' the process current directory, which relative paths elsewhere depend on.
                    Dim Path As String = Environment.CurrentDirectory
                    If .ShowDialog = DialogResult.OK Then
                        Me.LongName = .FileName
                        Environment.CurrentDirectory = Path
                        Filter.FilterIndex = .FilterIndex
                        Return Me
                    End If
                End With
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Like the instance version, but returns a new File and changes no existing object. An
        ''' empty filter first gets an all-files entry, so the dialog always has at least one entry.
        ''' AddExtension is on only when Extention is not empty. Cancel or error gives Nothing.
        ''' </summary>
        Public Shared Function OpenFile(ByVal Dir As Dir, ByVal Name As String, ByVal Extention As String, ByVal Filter As FileFilter) As File
            Try
                Dim FOF As New OpenFileDialog
                With FOF
                    .AddExtension = (Extention > "")
                    If Filter Is Nothing Then
                        Filter = New FileFilter
                        Filter.AddAllFilesItem()
                    End If
                    .CheckFileExists = Filter.IsCheckFileExists
                    .CheckPathExists = Filter.IsCheckPathExists
                    .DefaultExt = Extention
                    .DereferenceLinks = True
                    .FileName = Name
                    If Not IsNothing(Dir) Then .InitialDirectory = Dir.LongName

                    Try
                        If Filter.Count = 0 Then
                            Filter.AddAllFilesItem()
                        End If

                        If Filter.Count <> 0 Then
                            .Filter = Filter.Filter
                            ' The stored index is applied when no default extension is given or
                            ' when an index above 0 was stored. With an extension and index 0, the
                            ' dialog keeps its own default selection.
                            If Extention = String.Empty OrElse Filter.FilterIndex > 0 Then
                                .FilterIndex = Filter.FilterIndex
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    Dim Path As String = Environment.CurrentDirectory
                    If .ShowDialog = DialogResult.OK Then
                        Dim File As New File(.FileName)
                        Environment.CurrentDirectory = Path
                        Filter.FilterIndex = .FilterIndex
                        Return File
                    End If
                End With
            Catch ex As Exception
            End Try
        End Function

        Public Shared Function OpenFile(ByVal Dir As Dir, ByVal Name As String, ByVal Extention As String, ByVal Filter As String) As File
            Return OpenFile(Dir, Name, Extention, New FileFilter(Filter))
        End Function

        ' Mehrfacherfassung
        Public Shared Function OpenFiles(ByVal Dir As Dir, ByVal Name As String, ByVal Extention As String, ByVal FileFilter As FileFilter) As Files
            ' Multi-select variant that requires existing files and folders. Every selected name
            ' becomes a File in the order FileNames lists them. Cancel or an error returns an
            ' empty Files list, never Nothing.
            Dim Files As New Files
            Try
                Dim FOF As New OpenFileDialog
                With FOF
                    .AddExtension = (Extention > "")
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .DefaultExt = Extention
                    .DereferenceLinks = True
                    .FileName = Name
                    .Multiselect = True
                    If Not IsNothing(Dir) Then .InitialDirectory = Dir.LongName

                    Try
                        If FileFilter Is Nothing Then
                            FileFilter = New FileFilter
                            FileFilter.AddAllFilesItem()
                        End If
                        .Filter = FileFilter.Filter
                        ' Same index rule as in OpenFile: applied when there is no default
                        ' extension or a stored index above 0.
                        If Extention = String.Empty OrElse FileFilter.FilterIndex > 0 Then
                            .FilterIndex = FileFilter.FilterIndex
                        End If
                    Catch ex As Exception
                    End Try

                    ' The current directory is put back only after OK, as in the single-file
                    ' dialog.
                    Dim Path As String = Environment.CurrentDirectory
                    If .ShowDialog = DialogResult.OK Then
                        Environment.CurrentDirectory = Path
                        If Not FileFilter Is Nothing Then FileFilter.FilterIndex = .FilterIndex
                        For Each FileName As String In .FileNames
                            Files.Add(New File(FileName))
                        Next
                        Return Files
                    End If
                End With
            Catch ex As Exception
            End Try
            Return Files
        End Function

        ' SaveAs
        ' ------------------
        Public Shared Function GetDefaultSaveAsFile(ByVal LayoutKey As String, ByVal Filter As FileFilter) As File
            Return GetDefaultSaveAsFile(LayoutKey, Filter, String.Empty)
        End Function

        ''' <summary>
        ''' A missing filter becomes an all-files filter, so GetDefaultFile always has a filter to
        ''' set the stored index on.
        ''' </summary>
        Public Shared Function GetDefaultSaveAsFile(ByVal LayoutKey As String, ByVal Filter As FileFilter, ByVal DefaultName As String) As File
            If Filter Is Nothing Then
                Filter = New FileFilter
                Filter.AddAllFilesItem()
            End If
            Return GetDefaultFile(True, LayoutKey, DefaultName, Filter)
        End Function

        Public Shared Function GetDefaultOpenFile(LayoutKey As String, FilterText As String, FilterExt As String, AddAllFilesItem As Boolean) As File
            ' FilterText is passed twice, so it also serves as the default file name.
            Return GetDefaultOpenFile(LayoutKey, FilterText, FilterText, FilterExt, AddAllFilesItem)
        End Function

        Public Shared Function GetDefaultOpenFile(LayoutKey As String, DefaultName As String, FilterText As String, FilterExt As String, AddAllFilesItem As Boolean) As File
            Return GetDefaultFile(False, LayoutKey, DefaultName, FilterText, FilterExt, AddAllFilesItem)
        End Function

        Public Shared Function GetDefaultFile(IsForSave As Boolean, LayoutKey As String, FilterText As String, FilterExt As String, AddAllFilesItem As Boolean) As File
            ' FilterText also serves as the default file name, as in GetDefaultOpenFile.
            Return GetDefaultFile(IsForSave, LayoutKey, FilterText, FilterText, FilterExt, AddAllFilesItem)
        End Function

        ''' <summary>
        ''' Builds a one-entry filter from FilterText and FilterExt, adds the all-files entry on
        ''' request, and restores the index stored under LayoutKey &amp; "ix".
        ''' </summary>
        Public Shared Function GetDefaultFile(IsForSave As Boolean, LayoutKey As String, DefaultName As String, FilterText As String, FilterExt As String, AddAllFilesItem As Boolean) As File
            Dim Filter As New FileFilter
            Filter.Add(FilterText, FilterExt)
            If AddAllFilesItem Then Filter.AddAllFilesItem()
            Filter.FilterIndex = My.LayoutMaster.IntegerValue(LayoutKey & "ix")
            Return GetDefaultFile(IsForSave, LayoutKey, DefaultName, Filter)
        End Function

        ''' <summary>
        ''' Starts in the folder stored under LayoutKey, with the filter index stored under
        ''' LayoutKey &amp; "ix". After a choice both are written back: the folder of the chosen
        ''' file and the index the dialog left in Filter. Both dialogs get an empty default
        ''' extension, so the stored index is always applied. Cancel gives Nothing and stores
        ''' nothing.
        ''' </summary>
        Public Shared Function GetDefaultFile(IsForSave As Boolean, LayoutKey As String, DefaultName As String, Filter As FileFilter) As File
            Dim DefaultDir As Dir = My.LayoutMaster.DefaultDirValue(LayoutKey)
            Filter.FilterIndex = My.LayoutMaster.IntegerValue(LayoutKey & "ix")
            Dim File As File
            If IsForSave Then
                Dim Title As String = [To].Language("Speicherort auswählen", "Scelta file per salvare", "Choose file to save")
                File = SaveAs(DefaultDir, DefaultName, String.Empty, Filter, Title)
            Else
                File = OpenFile(DefaultDir, DefaultName, String.Empty, Filter)
            End If
            If Not File Is Nothing Then
                My.LayoutMaster.DirValue(LayoutKey) = File.Dir
                My.LayoutMaster.IntegerValue(LayoutKey & "ix") = Filter.FilterIndex
                Return File
            Else
                Return Nothing
            End If
        End Function
#End Region

#Region "SaveAs-Dialoge"
        ''' <summary>
        ''' The parameterless overloads below all start the dialog from this file itself.
        ''' </summary>
        Public Function SaveAs() As Result
            Return SaveAs(Me, "")
        End Function

        Public Function SaveAs(ByVal Title As String) As Result
            Return SaveAs(Me, Title)
        End Function

        Public Function SaveAs(ByVal Title As String, ByVal Filter As FileFilter) As Result
            Return SaveAs(Me, Title, Filter)
        End Function

        ''' <summary>
        ''' Keeps this file's Name and offers it in the given folder.
        ''' </summary>
        Public Function SaveAs(ByVal Dir As Dir) As Result
            Return SaveAs(Dir.File(Name), "")
        End Function

        Public Function SaveAs(ByVal NewFile As File) As Result
            Return SaveAs(NewFile, String.Empty)
        End Function

        Public Function SaveAs(ByVal NewFile As File, ByVal Title As String) As Result
            Return SaveAs(NewFile, Title, String.Empty)
        End Function

        ''' <summary>
        ''' A plain filter string gets an all-files entry appended before the dialog is shown.
        ''' </summary>
        Public Function SaveAs(ByVal NewFile As File, ByVal Title As String, ByVal Filter As String) As Result
            Dim FileFilter As New FileFilter(Filter)
            FileFilter.AddAllFilesItem()
            Return SaveAs(NewFile, Title, FileFilter)
        End Function

        ''' <summary>
        ''' Lets the user pick a target. If it differs from this path and this file exists, the file
        ''' is copied there and Copy's result is returned. If the same path is picked, or nothing is
        ''' on disk yet, Done is True with the chosen file and nothing is copied. Cancel returns a
        ''' default Result, Done False and File Nothing.
        ''' </summary>
        Public Function SaveAs(ByVal NewFile As File, ByVal Title As String, ByVal Filter As FileFilter) As Result
            Dim f As File = ChooseSaveAsFile(NewFile, Title, Filter)
            If Not f Is Nothing Then
                If LongName <> f.LongName AndAlso Exists Then
                    Return Copy(f)
                Else
                    Dim Result As New Result
                    Result.Done = True
                    Result.File = f
                    Return Result
                End If
            End If
        End Function

        Public Function ChooseSaveAsFile(ByVal Title As String, ByVal Filter As FileFilter) As File
            Return ChooseSaveAsFile(Me, Title, Filter)
        End Function

        Public Function ChooseSaveAsFile(ByVal NewFile As File, ByVal Title As String, ByVal Filter As FileFilter) As File
            Return ChooseSaveAsFile(Nothing, NewFile, Title, Filter)
        End Function

        ' Dir kann auch Nothing sein, dann wird bei NewFile nachgesehen und es kann auch dort Nothing sein, dann wird Me verwendet
        Public Function ChooseSaveAsFile(ByVal Dir As Dir, ByVal Title As String, ByVal Filter As FileFilter) As File
            Return ChooseSaveAsFile(Dir, Nothing, Title, Filter)
        End Function

        ''' <summary>
        ''' Seeds the save dialog from NewFile, or this file when NewFile is Nothing, and starts in
        ''' Dir or NewFile's folder. Without a usable filter it builds a one-entry filter labelled
        ''' with NewFile.Name that matches *.Ext, or *.* when there is no extension. OverwritePrompt
        ''' asks before an existing file is replaced. The picked filter index is not written back to
        ''' Filter.
        ''' </summary>
        Private Function ChooseSaveAsFile(ByVal Dir As Dir, ByVal NewFile As File, ByVal Title As String, ByVal Filter As FileFilter) As File
            If NewFile Is Nothing Then NewFile = Me
            If Dir Is Nothing Then Dir = NewFile.Dir

            Dim FSD As New SaveFileDialog()
            With FSD
                .AddExtension = True
                .CheckPathExists = True
                .DefaultExt = NewFile.Ext
                .FileName = NewFile.Name
                If Not Filter Is Nothing AndAlso Filter.Count <> 0 Then
                    Try
                        .Filter = Filter.Filter
                        .FilterIndex = Filter.FilterIndex
                    Catch ex As Exception
                    End Try
                Else
                    If NewFile.Ext > "" Then
                        .Filter = NewFile.Name & "|*." & NewFile.Ext
                    Else
                        .Filter = NewFile.Name & "|*.*"
                    End If
                End If
                .InitialDirectory = Dir.FileDir
                .OverwritePrompt = True
                .ValidateNames = True
                .Title = Title
                If .ShowDialog = DialogResult.OK Then
                    Return New File(.FileName)
                End If
            End With
        End Function

        Public Shared Function ChooseSaveAsFile(ByVal Title As String, ByVal Dir As Dir, ByVal Filter As FileFilter) As File
            Return ChooseSaveAsFile(Title, Dir, Nothing, Filter)
        End Function

        ''' <summary>
        ''' DefaultFile must not be Nothing, since its folder and name seed the dialog.
        ''' </summary>
        Public Shared Function ChooseSaveAsFile(ByVal Title As String, ByVal DefaultFile As File, ByVal Filter As FileFilter) As File
            Return ChooseSaveAsFile(Title, DefaultFile.Dir, DefaultFile.Name, Filter)
        End Function

        Public Shared Function ChooseSaveAsFile(ByVal Title As String, ByVal Dir As Dir, ByVal FileName As String, ByVal Filter As FileFilter) As File
            Return ChooseSaveAsFile(Title, Dir, FileName, Filter, True)
        End Function

        ''' <summary>
        ''' Open-dialog counterpart of the shared ChooseSaveAsFile further down: a Nothing Dir means
        ''' the desktop, FileName is split into default extension and name, and the picked filter
        ''' index goes back into Filter.
        ''' </summary>
        Private Shared Function ChooseOpenFile(ByVal Title As String, ByVal Dir As Dir, ByVal FileName As String, ByVal Filter As FileFilter, IsSaveAs As Boolean) As File
            If Dir Is Nothing Then
                Dir = Dir.SpecialDirs.DesktopDirectory
            End If

            Dim FSD As New OpenFileDialog()
            With FSD
                .AddExtension = True
                .CheckPathExists = True
                Dim FileId As FileId = Nothing
                ' FileId splits the given name into name and extension for the dialog's defaults;
                ' an empty FileName leaves both unset.
                If FileName > String.Empty Then FileId = New FileId(FileName)
                If Not FileId Is Nothing Then
                    .DefaultExt = FileId.Ext
                    .FileName = FileId.Name
                End If
                If Not Filter Is Nothing AndAlso Filter.Count <> 0 Then
                    Try
                        .Filter = Filter.Filter
                        .FilterIndex = Filter.FilterIndex
                    Catch ex As Exception
                    End Try
                Else
                    ' With neither filter nor file name, no filter is set at all.
                    If Not FileId Is Nothing Then
                        If FileId.Ext > "" Then
                            .Filter = FileId.Name & "|*." & FileId.Ext
                        Else
                            .Filter = FileId.Name & "|*.*"
                        End If
                    End If
                End If
                .InitialDirectory = Dir.FileDir
                .ValidateNames = True
                .Title = Title
                If .ShowDialog = DialogResult.OK Then
                    ' Writing the index back lets callers such as GetDefaultFile store the user's
                    ' last choice.
                    If Not Filter Is Nothing Then Filter.FilterIndex = .FilterIndex
                    Return New File(.FileName)
                End If
            End With
        End Function

        Public Shared Function ChooseOpenFile(ByVal Title As String, ByVal Dir As Dir, ByVal FileName As String, ByVal Filter As FileFilter) As File
            Return ChooseOpenFile(Title, Dir, FileName, Filter, False)
        End Function

        Public Shared Function SaveAs(ByVal Filter As FileFilter) As File
            Return SaveAs(Nothing, "", "", Filter, String.Empty)
        End Function

        Public Shared Function SaveAs(ByVal Dir As Dir, ByVal Filter As FileFilter) As File
            Return SaveAs(Dir, "", "", Filter, String.Empty)
        End Function

        ''' <summary>
        ''' A backslash after the first character marks Name as a path whose folder is used; a bare
        ''' name starts on the desktop. Example: "C:\out\a.txt" starts in C:\out, while "a.txt" or
        ''' "\a.txt" start on the desktop.
        ''' </summary>
        Public Shared Function SaveAs(ByVal Name As String, ByVal Extention As String, ByVal FilterText As String) As File
            If Name.IndexOf("\") > 0 Then
                Dim File As New File(Name)
                Return SaveAs(File.Dir, Name, Extention, FilterText)
            Else
                Return SaveAs(Dir.SpecialDirs.DesktopDirectory, Name, Extention, FilterText)
            End If
        End Function

        Public Shared Function SaveAs(ByVal Dir As Dir, ByVal Name As String, ByVal Extention As String, ByVal FilterText As String) As File
            Return SaveAs(Dir, Name, Extention, FilterText, String.Empty)
        End Function

        ''' <summary>
        ''' An empty FilterText leaves the filter Nothing, which the final SaveAs overload turns
        ''' into an all-files filter.
        ''' </summary>
        Public Shared Function SaveAs(ByVal Dir As Dir, ByVal Name As String, ByVal Extention As String, ByVal FilterText As String, ByVal Title As String) As File
            Dim Filter As FileFilter = Nothing
            If FilterText > String.Empty Then Filter = New FileFilter(FilterText)
            Return SaveAs(Dir, Name, Extention, Filter, Title)
        End Function

        Private Shared Function ChooseSaveAsFile(ByVal Title As String, ByVal Dir As Dir, ByVal FileName As String, ByVal Filter As FileFilter, ByVal IsSaveAs As Boolean) As File
            If Dir Is Nothing Then
                Dir = Dir.SpecialDirs.DesktopDirectory
            End If

            Dim FSD As New SaveFileDialog()
            With FSD
                .AddExtension = True
                .CheckPathExists = True
                Dim FileId As FileId = Nothing
                ' As in ChooseOpenFile, FileId supplies the default name and extension for the
                ' dialog.
                If FileName > String.Empty Then FileId = New FileId(FileName)
                If Not FileId Is Nothing Then
                    .DefaultExt = FileId.Ext
                    .FileName = FileId.Name
                End If
                If Not Filter Is Nothing AndAlso Filter.Count <> 0 Then
                    Try
                        .Filter = Filter.Filter
                        .FilterIndex = Filter.FilterIndex
                    Catch ex As Exception
                    End Try
                Else
                    If Not FileId Is Nothing Then
                        If FileId.Ext > "" Then
                            .Filter = FileId.Name & "|*." & FileId.Ext
                        Else
                            .Filter = FileId.Name & "|*.*"
                        End If
                    End If
                End If
                .InitialDirectory = Dir.FileDir
                .OverwritePrompt = True
                .ValidateNames = True
                .Title = Title
                If .ShowDialog = DialogResult.OK Then
                    ' The index is copied back only on OK, so a cancelled dialog leaves the
                    ' caller's stored index unchanged.
                    If Not Filter Is Nothing Then Filter.FilterIndex = .FilterIndex
                    Return New File(.FileName)
                End If
            End With
        End Function

        ''' <summary>
        ''' Returns the chosen File, or Nothing on cancel or error. Dir only sets the start folder
        ''' when Name is not empty; then Name's own folder is used if Dir is Nothing, and when that
        ''' folder exists only the bare name is pre-filled. Otherwise the dialog shows Name as
        ''' given. CheckFileExists False allows new names.
        ''' </summary>
        Public Shared Function SaveAs(ByVal Dir As Dir, ByVal Name As String, ByVal Extention As String, ByVal FileFilter As FileFilter, ByVal Title As String) As File
            Dim Result As File = Nothing
            Try
                If FileFilter Is Nothing Then
                    FileFilter = New FileFilter
                    FileFilter.AddAllFilesItem()
                End If
                With New SaveFileDialog
                    Try
                        .Filter = FileFilter.Filter
                        ' Index rule shared with the open dialogs: applied without a default
                        ' extension, or when a stored index above 0 exists.
                        If Extention = String.Empty OrElse FileFilter.FilterIndex > 0 Then
                            .FilterIndex = FileFilter.FilterIndex
                        End If
                    Catch
                    End Try
                    .AddExtension = Extention > ""
                    .CheckFileExists = False
                    .CheckPathExists = True
                    .DefaultExt = Extention
                    .DereferenceLinks = True
                    .FileName = Name
                    If Title > "" Then .Title = Title
                    If Name > "" Then
                        Dim File As New File(Name)
                        If Dir Is Nothing Then Dir = File.Dir
                        If Dir.Exists Then
                            .InitialDirectory = Dir.LongName
                            .FileName = File.Name
                        End If
                    End If
                    ' The process current directory is restored after OK, since the dialog may
                    ' have changed it.
                    Dim Path As String = Environment.CurrentDirectory
                    If .ShowDialog = DialogResult.OK Then
                        FileFilter.FilterIndex = .FilterIndex
                        Dim File As New File(.FileName)
                        Environment.CurrentDirectory = Path
                        Return File
                    End If
                    Return Result
                End With
            Catch
            End Try
        End Function

        ' Liefert den Namen einer Datei ohne die Nummerierung, deren Name mit Tempdatei)(xx(xx) unterstützt, x steht für Zahlen
        Public Shared Function CleanNumberedNameOf(ByVal Name As String) As String
            ' Trims, then cuts off every trailing character between "0" and "9". Examples:
            ' "Temp12" gives "Temp", " Report 07 " gives "Report " with its inner space kept, and
            ' "Temp(12)" stays as it is because it ends with ")". A name made only of digits, or
            ' an empty one, comes back unchanged.
            Name = Name.Trim
            For i As Integer = Name.Length To 1 Step -1
                Dim Zeichen As String = Name.Substring(i - 1, 1)
                If Zeichen < "0" OrElse Zeichen > "9" Then Return Name.Substring(0, i)
            Next
            Return Name
        End Function
#End Region

#Region "Copy"
        ''' <summary>
        ''' A new instance for the same path; Tag, LastErr and the lazily built helpers are not
        ''' carried over.
        ''' </summary>
        Public Function Clone() As File
            Return New File(LongName)
        End Function

        ''' <summary>
        ''' Only the copy's extension changes; this instance keeps its own.
        ''' </summary>
        Public Function Clone(ByVal Ext As String) As File
            Dim File As File = Clone()
            File.Ext = Ext
            Return File
        End Function

        ''' <summary>
        ''' Outcome of Copy, Move, Rename and the instance SaveAs. Callers get the default value,
        ''' Done False and File Nothing, whenever those methods end without an explicit return.
        ''' </summary>
        Public Structure Result
            Public Done As Boolean
            Public File As File
        End Structure

        Public Function Copy(ByVal File As File) As Result
            Return Copy(File, False)
        End Function

        ''' <summary>
        ''' Overwriting stays allowed; only the message choice is passed on.
        ''' </summary>
        Public Function Copy(ByVal File As File, ByVal IsDoMsg As Boolean) As Result
            Return Copy(File.LongName, False, IsDoMsg)
        End Function

        Public Function Copy(ByVal NewName As String) As Result
            Return Copy(NewName, False, False)
        End Function

        Public Function Copy(ByVal Dir As Dir) As Result
            Return Copy(Dir.FileDir & Name, False, False)
        End Function

        Public Function Copy(ByVal Dir As Dir, ByVal NewName As String) As Result
            Return Copy(Dir.FileDir & NewName, False, False)
        End Function

        ''' <summary>
        ''' Copies only an existing file. The target folder is created first and both read-only
        ''' flags are cleared, the source's staying cleared afterwards. Targets under 260 characters
        ''' use FileInfo.CopyTo, overwriting unless NotOverWrite. Longer targets use CopyFile with
        ''' \\?\ on both paths, which overwrites. A missing source, a folder that cannot be created
        ''' or an exception gives a default Result, with a message when IsDoMsg.
        ''' </summary>
        Public Function Copy(ByVal NewName As String, ByVal NotOverWrite As Boolean, ByVal IsDoMsg As Boolean) As Result
            Try
                If Exists Then
                    Dim File As New File(NewName)
                    If File.Dir.Create Then
                        Try
                            ' Cleared so that a read-only file is not refused; a failure here is
                            ' ignored and left to the copy itself.
                            IsReadOnly = False
                        Catch ex As Exception
                        End Try
                        Try
                            File.IsReadOnly = False
                        Catch ex As Exception
                        End Try
                        If NewName.Length < 260 Then
                            Dim fi As IO.FileInfo = FileInfo.CopyTo(NewName, Not NotOverWrite)
                            If Not fi Is Nothing Then
                                Dim R As Result
                                ' Done comes from the FileInfo that CopyTo returns, i.e. whether
                                ' the target exists right after the copy.
                                R.Done = fi.Exists
                                R.File = File
                                fi = Nothing
                                If Not R.Done Then
                                    If IsDoMsg Then [Do].CanNotCopyMsg()
                                End If
                                Return R
                            End If
                            fi = Nothing
                        Else
                            Dim R As New Result
                            ' Only the target's length picks this branch, and both paths get the
                            ' prefix.
                            R.Done = CopyFileKernel("\\?\" & LongName, "\\?\" & NewName)
                            If R.Done Then
                                R.File = File
                            Else
                                If IsDoMsg Then [Do].CanNotCopyMsg()
                            End If
                            Return R
                        End If
                    End If
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try
            ' Reached when the source is missing, the folder could not be created or an exception
            ' was caught.
            If IsDoMsg Then [Do].CanNotCopyMsg()
        End Function
#End Region

#Region "Move/Rename"
        Public Function Move(ByVal File As File) As Result
            Return Move(File, False)
        End Function

        Public Function Move(ByVal File As File, ByVal IsDoMsg As Boolean) As Result
            Return Move(File.LongName, IsDoMsg)
        End Function

        Public Function Move(ByVal NewLongName As String) As Result
            Return Move(NewLongName, False)
        End Function

        ''' <summary>
        ''' Moves only an existing file. The target folder is created, any file at the target is
        ''' made writable and deleted, and size and write time are recorded. Short paths use
        ''' FileInfo.MoveTo and confirm with Verify; long paths use MoveFileKernel and put the Win32
        ''' error into LastErr on failure. This instance keeps its old LongName, and the moved file
        ''' is returned in Result.File.
        ''' </summary>
        Public Function Move(ByVal NewLongName As String, ByVal IsDoMsg As Boolean) As Result
            Try
                If Exists Then
                    Dim File As New File(NewLongName)
                    Dim Result2 As New Result
                    If File = Me Then
                        Result2.Done = False
                        Result2.File = File
                    ElseIf File.Equals(Me) OrElse LongName.ToLower = NewLongName.ToLower Then
                        Result2.Done = Delete(IsDoMsg)
                        Return Result2
                    ElseIf File.Dir.Create Then
                        Try
                            File.IsReadOnly = False
                        Catch ex As Exception
                        End Try
                        ' FileInfo.MoveTo refuses an existing target, so whatever is there is
                        ' removed first.
                        If File.Exists Then File.Delete()
                        ' Taken before the move so Verify can check that the target has the same
                        ' size and a write time within two seconds.
                        Dim Length As Integer = Me.Length
                        Dim FileDate As DateTime = LastTime

                        Dim fi As IO.FileInfo = FileInfo
                        ' fi.Name is the name part only; both limits must hold for the System.IO
                        ' route, otherwise the kernel32 route is taken.
                        If NewLongName.Length < 260 AndAlso fi.Name.Length < 248 Then
                            fi.MoveTo(NewLongName)
                            Result2.Done = (File.Exists AndAlso File.Verify(Length, FileDate))
                        Else
                            Result2.Done = MoveFileKernel("\\?\" & LongName, "\\?\" & NewLongName)
                            If Result2.Done = False Then
                                Dim ex As Exception = File.GetLastExceptionKernel
                                If Not ex Is Nothing Then LastErr = ex.Message
                            End If
                        End If
                        If Result2.Done = True Then Result2.File = File
                        fi = Nothing
                        If IsDoMsg AndAlso Result2.Done = False Then [Do].CanNotMoveMsg()
                        Return Result2
                    End If
                End If
            Catch ex As Exception
                LastErr = ex.Message
                ' A path too long for System.IO is shown with the exception itself and returns an
                ' empty Result, skipping the generic message below.
                If TypeOf ex Is PathTooLongException AndAlso IsDoMsg Then
                    cc.Do.Msg("File.Move", ex)
                    Return New Result
                End If
            End Try
            If IsDoMsg Then [Do].CanNotMoveMsg()
        End Function

        ''' <summary>
        ''' Moves only into an existing folder, keeping the name; otherwise the result is a default
        ''' Result.
        ''' </summary>
        Public Function Move(ByVal Dir As Dir) As Result
            If Not IsNothing(Dir) AndAlso Dir.Exists Then
                Return Move(Dir.FileDir & Name)
            End If
        End Function

        ''' <summary>
        ''' A name with a path moves the file there; a bare name renames it within its folder. With
        ''' a path, LongName switches to the new name whatever the move returned; with a bare name,
        ''' only after a successful move.
        ''' </summary>
        Public Function Rename(ByVal NewName As String) As Result
            Dim FileId As New FileId(NewName)
            If FileId.HasPath Then
                Rename = Move(NewName)
                LongName = NewName
            Else
                Rename = Move(Dir.FileDir & NewName)
                If Rename.Done Then
                    LongName = Dir.FileDir & NewName
                End If
            End If
        End Function
#End Region

#Region "Delete"
        Public Function Delete() As Boolean
            Return Delete(False)
        End Function

        ''' <summary>
        ''' Returns True when the file is gone afterwards, including when it never existed. On
        ''' failure the result is False, a marker is left for a later retry, and a message appears
        ''' when IsDoMsg is True.
        ''' </summary>
        Public Function Delete(ByVal IsDoMsg As Boolean) As Boolean
            Try
                ' Outside HasDeleteFile's own call, a pending marker is handled first.
                ' HasDeleteFile deletes this file and then its marker; if the second call finds no
                ' marker left, that deletion succeeded and True is returned. If the first call
                ' finds nothing, or the marker is still there, the normal path below runs.
                If OnHasDelete = False AndAlso HasDeleteFile() AndAlso HasDeleteFile() = False Then
                    Return True
                Else
                    If Me.Exists Then
                        Try
                            ' A read-only file would refuse deletion, so the flag is cleared
                            ' first; failing to clear it is left to the delete call.
                            IsReadOnly = False
                        Catch ex As Exception
                        End Try
                        If LongName.Length < 260 Then
                            FileInfo.Delete()
                        Else
                            DeleteFileKernel("\\?\" & LongName)
                        End If
                    End If
                    ' Success is judged by the file being gone, not by the delete call's own
                    ' result.
                    If Me.Exists = False Then
                        Return True
                    Else
                        ' A file that could not be removed gets a marker, so the next Delete or
                        ' HasDeleteFile on this path tries again.
                        CreateDeleteFile()
                        If IsDoMsg Then [Do].CanNotDeleteMsg()
                    End If
                End If
            Catch ex As Exception
                LastErr = ex.Message
                ' After an exception, the marker is left only when no message is shown; with
                ' IsDoMsg the user is told instead.
                If IsDoMsg Then
                    [Do].CanNotDeleteMsg()
                Else
                    CreateDeleteFile()
                End If
            End Try
        End Function
#End Region

#Region "Dateiinhalt"
        ''' <summary>
        ''' Appends the text using VB binary file I/O. Writing at LOF + 1 places it right after the
        ''' last byte, because positions in these functions start at 1. Errors set LastErr and close
        ''' the file number.
        ''' </summary>
        Public Sub Add(ByVal Content As String)
            ' Declared before the Try so the catch can close the same file number.
            Dim iFileNo As Integer
            Try
                iFileNo = FreeFile()
                FileOpen(iFileNo, LongName, OpenMode.Binary)
                FilePut(iFileNo, Content, LOF(iFileNo) + 1, False)
                FileClose(iFileNo)
            Catch ex As Exception
                LastErr = ex.Message
                Try
                    ' Closing a number that was never opened throws, hence the empty catch.
                    FileClose(iFileNo)
                Catch
                End Try
            End Try
        End Sub

        ''' <summary>
        ''' Appends raw bytes; FileMode.Append also creates the file when it does not exist.
        ''' </summary>
        Public Sub Add(ByVal Binary() As Byte)
            Try
                Dim FS As New FileStream(LongName, FileMode.Append, FileAccess.Write)
                Dim BW As New BinaryWriter(FS)
                BW.Write(Binary)
                BW.Flush()
                BW.Close()
                FS.Close()
                FS.Dispose()
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Reads Length characters from the 0-based Position: FileGet fills a buffer of that many
        ''' spaces, and Position + 1 converts to the 1-based positions of VB file I/O. Example:
        ''' Position 0, Length 4 returns the first four characters. An empty or missing file gives
        ''' String.Empty, an error gives Nothing.
        ''' </summary>
        Public Function GetString(ByVal Position As Long, ByVal Length As Long) As String
            Dim FileNo As Integer
            Try
                If Not IsEmpty Then
                    Dim Content As String = Space(Length)
                    FileNo = FreeFile()
                    FileOpen(FileNo, LongName, OpenMode.Binary)
                    FileGet(FileNo, Content, Position + 1)
                    FileClose(FileNo)
                    Return Content
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                LastErr = ex.Message
                Try
                    FileClose(FileNo)
                Catch
                End Try
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Works on the text from ContentAscii and writes it back only if something matched. The
        ''' loop repeats until OfText no longer occurs, so replacements that form new matches are
        ''' replaced again; ToText must therefore not contain OfText. An empty OfText makes
        ''' String.Replace throw. Written back, the file ends with one extra line break.
        ''' </summary>
        Public Function Replace(ByVal OfText As String, ByVal ToText As String) As Boolean
            Replace = False
            Dim Content As String = ContentAscii
            Do While Content.IndexOf(OfText) >= 0
                Content = Content.Replace(OfText, ToText)
                Replace = True
            Loop
            If Replace = True Then
                ContentAscii = Content
            End If
        End Function

        ''' <summary>
        ''' Reads the text with the encoding StreamReader detects from a byte order mark, UTF-8
        ''' otherwise, and rejoins the lines with Environment.NewLine, one after every line. On
        ''' error it shows a message and falls back to the binary Content getter.
        ''' </summary>
        Public Property ContentAscii() As String
            Get
                Dim sb As New StringBuilder

                Try
                    Dim sr As New StreamReader(LongName, True)
                    Do While sr.EndOfStream = False
                        sb.AppendLine(sr.ReadLine)
                    Loop
                    sr.Close()

                    Return sb.ToString
                Catch ex As Exception
                    cc.Do.Msg("File.ContextAscii", ex)
                End Try

                Return Content
            End Get
            Set(ByVal Value As String)
                ' Replaces the file with Value followed by a line break, in Encoding, which is
                ' UTF-8 unless set. The writer is opened before the Try, so an error opening it
                ' reaches the caller.
                Dim File As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(LongName, False, Encoding)
                Try
                    File.WriteLine(Value)
                Catch ex As Exception
                    cc.Do.Msg("File.SaveAsciiContent", ex)
                    LastErr = ex.Message
                End Try
                File.Flush()
                File.Close()
            End Set
        End Property

        ''' <summary>
        ''' Writes Value exactly, without an added line break, replacing the file; True on success,
        ''' False after the error is shown.
        ''' </summary>
        Public Function WriteContent(Value As String, Encoding As System.Text.Encoding) As Boolean
            Try
                Dim File As New StreamWriter(LongName, False, Encoding)
                File.Write(Value)
                File.Flush()
                File.Close()
                Return True
            Catch ex As Exception
                cc.Do.Msg("File.WriteContent", ex)
                LastErr = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads the whole file as one string with VB binary I/O into a buffer sized by Length. If
        ''' the direct read fails, the file is copied to a temporary file and read from there, and
        ''' LastErr is cleared when that works. Both failing gives Nothing; an empty or missing file
        ''' gives String.Empty.
        ''' </summary>
        Public Property Content() As String
            Get
                Dim Text As String
                Dim FileNo As Integer
                Try
                    If Not IsEmpty Then
                        ' Space(Length) sizes the buffer to the byte count, so FileGet fills it
                        ' from the start of the file.
                        Text = Space(Length)
                        FileNo = FreeFile()
                        FileOpen(FileNo, LongName, OpenMode.Binary)
                        FileGet(FileNo, Text)
                        FileClose(FileNo)
                        Return Text
                    Else
                        Return String.Empty
                    End If
                Catch ex As Exception
                    LastErr = ex.Message
                    Try
                        FileClose(FileNo)
                    Catch
                    End Try
                    Dim ContentFile As New TempFile
                    ' The fallback reads a temporary copy instead of the file itself.
                    If Copy(ContentFile).Done Then
                        Try
                            Text = Space(ContentFile.Length)
                            FileNo = FreeFile()
                            FileOpen(FileNo, ContentFile.LongName, OpenMode.Binary)
                            FileGet(FileNo, Text)
                            FileClose(FileNo)
                            LastErr = Nothing
                            Return Text
                        Catch
                        End Try
                    End If
                    Return Nothing
                End Try
            End Get
            Set(ByVal Value As String)
                ' A binary-mode write does not shorten an existing file, so the old file is
                ' removed first; any pending marker is handled by the same call.
                Delete()
                Dim iNumFile As Integer
                Try
                    iNumFile = FreeFile()
                    FileOpen(iNumFile, LongName, OpenMode.Binary)
                    FilePut(iNumFile, Value)
                    FileClose(iNumFile)
                Catch ex As Exception
                    LastErr = ex.Message
                    Try
                        FileClose(iNumFile)
                    Catch
                    End Try
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Nothing means UTF-8, as the Encoding property returns.
        ''' </summary>
        Protected Friend mEncoding As System.Text.Encoding

        Public Property Encoding As System.Text.Encoding
            Get
                If mEncoding Is Nothing Then
                    Return System.Text.Encoding.UTF8
                Else
                    Return mEncoding
                End If
            End Get
            Set(ByVal Value As System.Text.Encoding)
                mEncoding = Value
            End Set
        End Property

        Public Function GetEncoding() As Encoding
            Dim e As Encoding = Encoding.Default
            Using fs As New FileStream(LongName, FileMode.Open)
                Using sr As New StreamReader(fs, e, detectEncodingFromByteOrderMarks:=True)
                    Return sr.CurrentEncoding
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Decodes the bytes of Binary as UTF-16 little-endian. A byte order mark at the start
        ''' stays in the string as U+FEFF, and when Binary returns Nothing, GetString throws.
        ''' </summary>
        Public Function FromUnicode() As String
            Return Encoding.Unicode.GetString(Binary)
        End Function

        Public Sub ToUnicode(Text As String)
            ' UTF8Encoding(False) writes UTF-8 without a byte order mark, replacing the file.
            Dim encUTF8 As New System.Text.UTF8Encoding(False)
            Dim swriter As New System.IO.StreamWriter(LongName, False, encUTF8)
            swriter.Write(Text)
            swriter.Close()
        End Sub

        ' Dateiinhalt
        Public Property Binary As Byte()
            Get
                Try
                    Dim Fs As New FileStream(LongName, FileMode.Open, FileAccess.Read)
                    Dim Br As New BinaryReader(Fs)
                    ' Reads Length bytes, so a file for which Length gives 0 comes back as an
                    ' empty array.
                    Dim Result() As Byte = Br.ReadBytes(Length)
                    Br.Close()
                    Fs.Close()
                    Fs.Dispose()
                    Return Result
                Catch ex As Exception
                    LastErr = ex.Message
                    Return Nothing
                End Try
            End Get
            Set(ByVal Value As Byte())
                Try
                    ' FileMode.Create creates or truncates, so the file ends up holding exactly
                    ' Value.
                    Dim FS As New FileStream(LongName, FileMode.Create, FileAccess.Write)
                    Dim BW As New BinaryWriter(FS)
                    BW.Write(Value)
                    BW.Flush()
                    BW.Close()
                    FS.Close()
                    FS.Dispose()
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            End Set
        End Property

#Region "Load File-Part Funktions"
        ''' <summary>
        ''' Reader and stream kept open between GetBinary calls so each call continues where the
        ''' previous one stopped; GetBinaryEnd closes them and Dispose calls it.
        ''' </summary>
        Dim fs As System.IO.FileStream
        Dim br As System.IO.BinaryReader

        ''' <summary>
        ''' Restarts at offset 0: closes any open stream, opens the file for reading and returns the
        ''' first RecordLen bytes, or the whole file if shorter. Example: RecordLen 100 on a 40-byte
        ''' file returns 40 bytes, and a 0-byte file gives an empty array. The streams stay open for
        ''' the next GetBinary call.
        ''' </summary>
        Private Function GetBinaryBegin(ByVal RecordLen As Integer) As Byte()

            Try
                If fs IsNot Nothing Then GetBinaryEnd()
                fs = New FileStream(LongName, FileMode.Open, FileAccess.Read)
                br = New BinaryReader(fs)
                Try

                    Dim lFileLen As Long = fs.Length
                    If lFileLen < CType(RecordLen, Long) Then RecordLen = CType(lFileLen, Integer)

                    Dim Result(RecordLen - 1) As Byte

                    br.Read(Result, 0, RecordLen)
                    Return Result
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Sequential record reader. The first call, and any call after the end was reached, starts
        ''' over at offset 0; later calls return the next RecordLen bytes, the last one cut to what
        ''' remains, and close the streams at the end. Example, 250-byte file, RecordLen 100: 100,
        ''' 100, then 50 bytes, and the next call starts again at byte 0. Callers stop by counting
        ''' bytes against the file length.
        ''' </summary>
        Public Function GetBinary(ByVal RecordLen As Integer) As Byte()
            Try
                If fs Is Nothing OrElse br Is Nothing OrElse br.BaseStream.Position = br.BaseStream.Length Then
                    Return GetBinaryBegin(RecordLen)
                End If

                Try
                    Dim lPos As Integer = CInt(br.BaseStream.Position)
                    Dim lNewPos As Long = lPos + RecordLen
                    Dim lFileLen As Long = fs.Length
                    If lFileLen < lNewPos Then
                        RecordLen = CType((lFileLen - lPos), Integer)
                        If RecordLen = 0 Then
                            GetBinaryEnd()
                            Return Nothing
                        End If
                    End If

                    Dim Result(RecordLen - 1) As Byte

                    br.Read(Result, 0, RecordLen)
                    ' Reaching the end closes the streams, so the next call begins a new pass from
                    ' the start.
                    If br.BaseStream.Position = lFileLen Then
                        GetBinaryEnd()
                    End If
                    Return Result
                Catch ex As Exception
                    GetBinaryEnd()
                End Try
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Can be called any number of times; it closes and forgets reader and stream, so the next
        ''' GetBinary starts from the beginning.
        ''' </summary>
        Friend Sub GetBinaryEnd()
            If Not br Is Nothing Then
                br.Close()
                br = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
                fs = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Opens the file on each call and returns the 0-based record RecordNum of RecordLen bytes.
        ''' It first reads RecordNum * RecordLen bytes to advance, then reads the record, cut at the
        ''' end of the file. Example: RecordLen 100, RecordNum 2 on a 250-byte file skips 200 bytes
        ''' and returns 50. An empty file or a start at or past the end gives Nothing.
        ''' </summary>
        <Obsolete("Don't use this Property any more. Use the Function GetBinary(recordLen) instead.")>
        Public Function GetBinary(ByVal RecordLen As Integer, ByVal RecordNum As Integer) As Byte()
            Try
                Dim Fs As New FileStream(LongName, FileMode.Open, FileAccess.Read)
                Dim Br As New BinaryReader(Fs)
                Try
                    Dim Result() As Byte
                    Dim lPos As Long = RecordLen * RecordNum
                    Dim lNewPos As Long = lPos + RecordLen
                    Dim lFileLen As Long = Fs.Length
                    If lFileLen < lPos Or lFileLen = 0 Then
                        Fs.Close()
                        Br.Close()
                        Fs.Dispose()
                        Return Nothing
                    End If
                    If lFileLen > lPos And lPos > 0 Then
                        ReDim Result(lPos - 1)
                        Br.Read(Result, 0, lPos)
                    End If
                    If lFileLen < lNewPos Then
                        RecordLen = lFileLen - lPos
                        If RecordLen = 0 Then
                            Fs.Close()
                            Br.Close()
                            Fs.Dispose()
                            Return Nothing
                        End If
                    End If
                    ReDim Result(RecordLen - 1)
                    Br.Read(Result, 0, RecordLen)
                    Br.Close()
                    Fs.Close()
                    Fs.Dispose()
                    Return Result
                Catch ex As Exception
                    Br.Close()
                    Fs.Close()
                    Fs.Dispose()
                End Try
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        Public ReadOnly Property Binary(ByVal RecordLen As Integer, ByVal RecordNum As Integer) As Byte()
            Get
                Return GetBinary(RecordLen)
            End Get
        End Property
#End Region


        Public Property StreamContent() As System.IO.Stream
            Get
                ' Returns the FileStream of a new StreamReader. The caller owns it and must close
                ' it to release the file.
                Dim Result As New IO.StreamReader(LongName, True)
                Return Result.BaseStream
            End Get
            Set(ByVal Value As System.IO.Stream)
                Try
                    ' Rewinds Value, so it must be seekable; a stream that is not fails here and
                    ' only sets LastErr. It is then copied in 1024-byte chunks into a newly
                    ' created or truncated file, and Value itself is left open.
                    Value.Position = 0
                    Dim iSize = 1024
                    Dim byteData(iSize - 1) As Byte
                    Dim iLen As Integer = Value.Read(byteData, 0, iSize)
                    Dim Fs As New IO.FileStream(LongName, IO.FileMode.Create)
                    Do While iLen > 0
                        Fs.Write(byteData, 0, iLen)
                        iLen = Value.Read(byteData, 0, iSize)
                    Loop
                    Fs.Close()
                    Fs.Dispose()
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            End Set
        End Property
#End Region

#Region "Icons/Images etc."
        Public ReadOnly Property IsOfficeFile() As Boolean
            Get
                Try
                    ' Decided by extension alone, case-insensitively; Substring(1) drops the
                    ' leading dot. A file without extension makes Substring throw, which is caught
                    ' and gives False, as does any extension not listed.
                    Select Case FileInfo.Extension.ToLower.Substring(1)
                        Case "xls", "xlsx", "xlt", "xlsm", "xltx", "xltm", "xlam", "xlsb"
                            Return True
                        Case "doc", "docx", "dot", "docm", "dotx", "dotm"
                            Return True
                        Case "ppt", "pptx", "pptm", "ppsx", "pps", "ppsm"
                            Return True
                    End Select
                Catch ex As Exception

                End Try
            End Get
        End Property

        ''' <summary>
        ''' First a fixed list of extensions, then the registry: an extension key whose
        ''' PerceivedType value is "image" also counts. A missing key, a missing extension or any
        ''' error gives False.
        ''' </summary>
        Public ReadOnly Property IsImage() As Boolean
            Get
                Try
                    Dim ext As String = FileInfo.Extension.ToLower
                    Select Case ext.Substring(1)
                        Case "jpg", "bmp", "jpeg", "png", "psd", "pcx", "tif", "gif", "tga", "wpg", "emf", "tif", "j2k", "jp2"
                            Return True
                    End Select

                    Dim Permission As New RegistryPermission(RegistryPermissionAccess.Read, "\\HKEY_CLASSES_ROOT")
                    Dim Rootkey As RegistryKey = Microsoft.Win32.Registry.ClassesRoot

                    Dim Key As RegistryKey = Rootkey.OpenSubKey(ext)
                    If Not Key Is Nothing Then
                        Return Key.GetValue("PerceivedType") = "image"
                    End If
                Catch ex As Exception

                End Try
            End Get
        End Property

        ''' <summary>
        ''' Time of the last successful Image load; MinValue means none yet or the last load failed.
        ''' </summary>
        Private mImageDate As DateTime    ' Zeitpunkt der letzten Image-Abfrage
        Private mImageSize As Size    ' Größe der Grafik
        Public ReadOnly Property ImageSize As Size
            Get
                ' Reloads the image when none was loaded or when the file's write time is newer
                ' than the last load, so the size follows changes on disk. Only the size is kept
                ' from that load.
                If mImageDate.Equals(DateTime.MinValue) OrElse mImageDate < LastTime Then
                    Dim Dummy = Image   ' Grafik neu holen, falls sich die Zeit geändert hat
                End If
                Return mImageSize
            End Get
        End Property

        ''' <summary>
        ''' Loads from a temporary copy with the same extension and records size and load time for
        ''' ImageSize. If loading throws, the load time is reset, and for a file IsImage accepts,
        ''' the associated icon is returned as a bitmap. A missing file gives Nothing.
        ''' </summary>
        Public ReadOnly Property Image As Image
            Get
                Try
                    If Exists Then
                        Dim TempCopy As New TempFile
                        TempCopy.Ext = Ext
                        Copy(TempCopy)
                        ' Image.FromFile keeps its source file locked while the image lives.
                        ' Loading from a temporary copy leaves the original file free.
                        ' GDI+ opens the file itself, so it gets the system's form of the path.
                        Image = Drawing.Image.FromFile(TempCopy.FileInfo.FullName)
                        TempCopy.Delete()
                        mImageSize = Image.Size
                        mImageDate = Now
                        Exit Property
                    End If
                Catch ex As Exception
                    mImageDate = Nothing
                    Try
                        If IsImage Then
                            Return Icon.ToBitmap
                        End If
                    Catch ex2 As Exception
                        LastErr = ex.Message
                    End Try
                End Try
            End Get
        End Property
#End Region

#Region "Temp-File"
        ''' <summary>
        ''' The random name from Path.GetRandomFileName gets its extension replaced by tmp, inside
        ''' the application's temp folder.
        ''' </summary>
        Public Shared Function TempFile() As File
            Dim TmpFile As File = Application.Directories.TempDir.File(IO.Path.GetRandomFileName)
            TmpFile.Ext = "tmp"
            Return TmpFile
        End Function

        Public Shared Function TempFile(ByVal SubDirName As String) As File
            ' Same as above, inside the named subfolder of the temp folder.
            Dim TmpFile As File = Application.Directories.TempDir(SubDirName).File(IO.Path.GetRandomFileName)
            TmpFile.Ext = "tmp"
            Return TmpFile
        End Function
#End Region

#Region "Check Length And Date"
        ''' <summary>
        ''' True when the file exists, has the given size and its write time lies strictly within
        ''' two seconds of FileDate, either side. Example: recorded 12:00:00, found 12:00:01.5 gives
        ''' True, found 12:00:02 gives False. If the time cannot be read (MinValue), the size alone
        ''' decides. A missing file gives False.
        ''' </summary>
        Public Function Verify(ByVal Length As Integer, ByVal FileDate As DateTime) As Boolean
            If Exists Then
                Dim t As DateTime = LastTime
                If t.Equals(DateTime.MinValue) Then
                    Return (Me.Length = Length)
                ElseIf Me.Length = Length Then
                    If t.Equals(FileDate) Then
                        Return True
                    ElseIf t < FileDate AndAlso t.AddSeconds(2) > FileDate Then
                        Return True
                    ElseIf FileDate < t AndAlso FileDate.AddSeconds(2) > t Then
                        Return True
                    End If
                End If
            End If
        End Function

        Public Function Verify(ByVal File As File) As Boolean
            ' Two missing files count as matching. If only one of them exists, the size and time
            ' checks normally fail.
            If Not Exists AndAlso Not File.Exists Then
                Return True
            Else
                Return Verify(File.Length, File.LastTime)
            End If
        End Function

        ''' <summary>
        ''' Appends (1), (2) and so on to the original ShortName until no file with that name
        ''' exists, renaming this instance. Example: with "a" and "a(1)" taken, it settles on
        ''' "a(2)". The Boolean result becomes the text "True" or "False", telling whether the name
        ''' changed.
        ''' </summary>
        Public Function SetFreeName() As String
            Dim OldName As String = ShortName
            Dim n As Integer
            Do While Exists()
                n += 1
                ShortName = OldName & "(" & n & ")"
            Loop
            Return (n > 0)
        End Function
#End Region

#Region "Process"
        Public Function Run() As Diagnostics.Process
            Return Run(Nothing, Nothing)
        End Function

        Public Function Run(ByVal UserName As String, ByVal Password As System.Security.SecureString, ByVal Domain As String) As Diagnostics.Process
            Return Run(Nothing, Nothing, UserName, Password, Domain, False)
        End Function

        Public Function Run(ByVal Arg As String) As Diagnostics.Process
            ' The single argument is passed through unquoted.
            Dim s(0) As String
            s(0) = Arg
            Return Run(s, Nothing)
        End Function

        Public Function Run(ByVal Args() As String) As Diagnostics.Process
            Return Run(Args, Nothing)
        End Function

        Public Function Run(ByVal WorkingDir As Dir) As Diagnostics.Process
            Return Run(Nothing, WorkingDir)
        End Function

        Public Function Run(ByVal Args() As String, ByVal WorkingDir As Dir) As Diagnostics.Process
            Return Run(Args, WorkingDir, Nothing, Nothing, Nothing, False)
        End Function

        ''' <summary>
        ''' Starts the file only if it exists. Args are joined with single spaces and trimmed,
        ''' without quoting, so an argument with spaces arrives as several. The working directory is
        ''' used only if it exists. A user name turns UseShellExecute off, as credentials require;
        ''' RunAsAdmin sets the runas verb, which acts only with shell execution. Errors set LastErr
        ''' and give Nothing.
        ''' </summary>
        Public Function Run(ByVal Args() As String, ByVal WorkingDir As Dir, ByVal UserName As String, ByVal Password As System.Security.SecureString, ByVal Domain As String, ByVal RunAsAdmin As Boolean) As Diagnostics.Process
            Try
                If Exists Then
                    Dim ArgsText As String = Nothing
                    If Args IsNot Nothing Then
                        For Each Arg As String In Args
                            ArgsText &= Arg & " "
                        Next
                        ArgsText = ArgsText.Trim
                    End If
                    Dim Info As New ProcessStartInfo(LongName, ArgsText)
                    If Not WorkingDir Is Nothing Then
                        If WorkingDir.Exists Then Info.WorkingDirectory = WorkingDir.LongName
                    End If
                    If UserName > "" Then
                        Info.UserName = UserName
                        Info.Password = Password
                        Info.Domain = Domain
                        Info.UseShellExecute = False
                    End If
                    If RunAsAdmin Then
                        Info.Verb = "runas"
                    End If
                    cc.Do.CursorWait()
                    Try
                        Run = Process.Start(Info)
                    Catch ex As Exception When Environment.OSVersion.Platform = PlatformID.Unix AndAlso Info.UseShellExecute
                        ' Mono hands no document to the desktop's opener itself.
                        Run = Process.Start("xdg-open", """" & FileInfo.FullName & """")
                    End Try
                    cc.Do.CursorReset()
                    Return Run
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Overwrites Info.FileName with this path and keeps every other setting of Info; unlike
        ''' the other overloads it does not check that the file exists.
        ''' </summary>
        Public Function Run(ByVal Info As ProcessStartInfo) As Diagnostics.Process
            Try
                Info.FileName = LongName
                cc.Do.CursorWait()
                Run = Process.Start(Info)
                cc.Do.CursorReset()
                Return Run
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
#End Region

        ''' <summary>
        ''' The icon associated with the file; Nothing for a missing file or when extraction fails.
        ''' </summary>
        Public ReadOnly Property Icon() As Drawing.Icon
            Get
                If Exists Then
                    Try
                        Return Drawing.Icon.ExtractAssociatedIcon(LongName)
                    Catch
                    End Try
                End If
            End Get
        End Property

#Region "File-Eigenschaften"
        ''' <summary>
        ''' Reads the file's access control list, adds an allow or deny rule for the account and
        ''' writes the list back. Errors are shown rather than thrown.
        ''' </summary>
        Public Sub AddFileSecurity(account As IdentityReference, rights As FileSystemRights, controlType As AccessControlType)
            Try
                Dim finfo As New IO.FileInfo(LongName)
                Dim fsecurity As FileSecurity = finfo.GetAccessControl()
                Dim faccess As New FileSystemAccessRule(account, rights, controlType)
                fsecurity.AddAccessRule(faccess)
                finfo.SetAccessControl(fsecurity)
            Catch ex As Exception
                cc.Do.Msg("AddFileSecurity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same as above with the account given by name, which FileSystemAccessRule turns into an
        ''' NTAccount.
        ''' </summary>
        Public Sub AddFileSecurity(account As String, rights As FileSystemRights, controlType As AccessControlType)
            Try
                Dim finfo As New IO.FileInfo(LongName)
                Dim fsecurity As FileSecurity = finfo.GetAccessControl()
                Dim faccess As New FileSystemAccessRule(account, rights, controlType)
                fsecurity.AddAccessRule(faccess)
                finfo.SetAccessControl(fsecurity)
            Catch ex As Exception
                cc.Do.Msg("AddFileSecurity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' RemoveAccessRule takes the given rights away from a matching rule of the same account
        ''' and control type, then the list is written back.
        ''' </summary>
        Public Sub RemoveFileSecurity(account As IdentityReference, rights As FileSystemRights, controlType As AccessControlType)
            Try
                Dim finfo As New IO.FileInfo(LongName)
                Dim security As FileSecurity = finfo.GetAccessControl()
                security.RemoveAccessRule(New FileSystemAccessRule(account, rights, controlType))
                finfo.SetAccessControl(security)
            Catch ex As Exception
                cc.Do.Msg("RemoveFileSecurity", ex)
            End Try
        End Sub

        Public Sub RemoveFileSecurity(account As String, rights As FileSystemRights, controlType As AccessControlType)
            Try
                Dim finfo As New IO.FileInfo(LongName)
                Dim security As FileSecurity = finfo.GetAccessControl()
                security.RemoveAccessRule(New FileSystemAccessRule(account, rights, controlType))
                finfo.SetAccessControl(security)
            Catch ex As Exception
                cc.Do.Msg("RemoveFileSecurity", ex)
            End Try
        End Sub

        ' Erzeugt eine neue Databox, um sie in diese Datei zu speichern
        Public ReadOnly Property NewBox(Name As String) As DataBox
            Get
                ' Each access creates a new DataBox bound to this path.
                Return New DataBox(Name, LongName)
            End Get
        End Property
#End Region

#Region "GZip"
        ''' <summary>
        ''' Values given to the shortcut's WindowStyle by CreateShortCut.
        ''' </summary>
        Public Enum ShortCutWindowStyles
            Normal = 1
            Maximized = 3
            Minimized = 7
        End Enum

        Public Function ToGZip() As File
            ' The target is this path with its extension replaced by GZip.
            Dim File As New File(LongName)
            File.Ext = "GZip"
            Return ToGZip(File)
        End Function

        ''' <summary>
        ''' Reads the whole file into memory and writes it through a DeflateStream, so the output is
        ''' raw Deflate data without a GZip header, as FromGZip expects. The buffer's upper bound is
        ''' s.Length, one element more than the file, and the write takes b.Length - 1, the file
        ''' length: a 10-byte file gives an 11-element buffer and 10 written bytes.
        ''' </summary>
        Public Function ToGZip(GZipFile As File) As File
            Try
                Dim s As New IO.FileStream(LongName, IO.FileMode.Open)
                Dim b(s.Length) As Byte
                s.Read(b, 0, b.Length)
                s.Close()
                s.Dispose()
                Dim fileStreamTarget As New IO.FileStream(GZipFile.LongName, IO.FileMode.Create, IO.FileAccess.Write)
                Dim compressedStream As New IO.Compression.DeflateStream(fileStreamTarget, IO.Compression.CompressionMode.Compress)
                compressedStream.Write(b, 0, b.Length - 1)
                compressedStream.Close()
                fileStreamTarget.Close()
                fileStreamTarget.Dispose()
                Return GZipFile
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function

        Public Function FromGZip() As File
            Dim File As New File(LongName)
            ' A .gz file loses its extension, any other file gets extension unpacked.
            If File.IsExt("gz") Then File.Ext = "" Else File.Ext = "unpacked"
            Return FromGZip(File)
        End Function

        ''' <summary>
        ''' Inflates this file as raw Deflate data into the target in chunks of up to 4097 bytes
        ''' until Read returns 0. leaveOpen True keeps the source stream open until it is closed
        ''' explicitly below. Returns the target, or Nothing with LastErr set on error.
        ''' </summary>
        Public Function FromGZip(File As File) As File
            Try

                Dim fileStreamSource As New IO.FileStream(LongName, IO.FileMode.Open)

                Dim fileStreamTarget As New IO.FileStream(File.LongName, IO.FileMode.Create, IO.FileAccess.Write)
                Dim compressedStream As New IO.Compression.DeflateStream(fileStreamSource, IO.Compression.CompressionMode.Decompress, True)

                Dim bytes(4096) As Byte

                Do

                    Dim numBytesRead As Integer
                    numBytesRead = compressedStream.Read(bytes, 0, bytes.Length)
                    If (numBytesRead = 0) Then Exit Do
                    fileStreamTarget.Write(bytes, 0, numBytesRead)

                Loop

                compressedStream.Close()
                fileStreamTarget.Close()
                fileStreamTarget.Dispose()

                fileStreamSource.Close()
                fileStreamSource.Dispose()

                Return File
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
#End Region

#Region "File-Properties"
        Public Sub ShowProperties()
            Dim dirFileDialog As New DirFilePropertiesDialog(LongName)
            dirFileDialog.ShowDirFilePropertiesDialog(False)
        End Sub

#Region "Verknüpfung erzeugen"
        Public Function CreateShortCut(ShortCutFile As String, Description As String) As Boolean
            ' Defaults: this file's folder as working directory, normal window, no arguments.
            Return CreateShortCut(ShortCutFile, Description, Dir.LongName, File.ShortCutWindowStyles.Normal, Nothing)
        End Function

        ''' <summary>
        ''' Uses the WScript.Shell COM object through late binding. An empty ShortCutFile becomes
        ''' ShortName.lnk, and .lnk is appended when the name does not end with it, checked
        ''' case-insensitively. Returns True after Save, or False with LastErr set.
        ''' </summary>
        Public Function CreateShortCut(ShortCutFile As String, Description As String, WorkingDir As String, WindowStyle As File.ShortCutWindowStyles, Arguments As String) As Boolean
            Try
                If ShortCutFile = "" Then ShortCutFile = ShortName & ".lnk"
                Dim objSh As Object = CreateObject("WScript.Shell")
                If ShortCutFile.ToLower.EndsWith(".lnk") = False Then ShortCutFile = ShortCutFile & ".lnk"
                With objSh.CreateShortcut(ShortCutFile)
                    .TargetPath = LongName
                    .WindowStyle = WindowStyle
                    .Description = Description
                    .WorkingDirectory = WorkingDir
                    .Arguments = Arguments
                    .Save()
                End With
                Return True
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
#End Region
#End Region

#Region "IDisposable Support"
        ''' <summary>
        ''' Set after the first Dispose so later calls do nothing.
        ''' </summary>
        Private disposedValue As Boolean = False        ' Ermittelt, ob Objekt bereits bereinigt wurde.

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Drops references and closes any stream GetBinary left open; the file on disk is not
            ' touched.
            If Not Me.disposedValue Then
                Tag = Nothing
                AliasName = Nothing
                Description = Nothing
                mLogFile = Nothing
                GetBinaryEnd()
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Den Bereinigungscode in "Dispose(ByVal disposing As Boolean)" einfügen.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Private mTreeItem As FileTreeItem

        ''' <summary>
        ''' Built once per instance and reused on every later access.
        ''' </summary>
        Public ReadOnly Property TreeItem As Build.ITreeItem
            Get
                If mTreeItem Is Nothing Then
                    mTreeItem = New FileTreeItem(Me)
                End If
                Return mTreeItem
            End Get
        End Property

    End Class
End Namespace
