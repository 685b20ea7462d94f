' Wraps a zip archive on disk as a File, using the Xceed zip library, so files and folders can be
' added, entries listed and extracted, and a date kept in the zip's name. All archive access goes
' through ZipArchiv, which caches one ZipArchive object; that object is dropped whenever the zip
' is renamed or replaced. Each library call passes the shared ZipEvents object with an operation
' text, and its handlers raise Progression, set mHasErr and record the last target as CopiedFile.
' Extraction resets mHasErr and CopiedFile before copying and reads them afterward, so it depends
' on those handlers running during the copy. Once CryptKey is set, EncryptContent chooses between
' encrypting each entry as Add stores it and encrypting the finished zip through Encrypt; Decrypt
' undoes either.
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Application
Imports Xceed
Imports Xceed.FileSystem
Imports Xceed.Compression
Imports Xceed.Zip

Namespace Data
    Public Class ZipFile
        Inherits File

        ''' <summary>
        ''' When set, Add stores each file under its directory path without the drive root, and File
        ''' rebuilds that path below the destination. When clear, entries go to the archive root and
        ''' lookups use the bare file name.
        ''' </summary>
        Public IncludePath As Boolean
        ''' <summary>
        ''' When set, a file that fails to be added is copied to another directory and added once
        ''' more from there.
        ''' </summary>
        Public TryToCopyOpenFiles As Boolean
        ''' <summary>
        ''' Limits that retry to one attempt: Add sets it before calling itself on the copy, and it
        ''' is cleared after each attempt.
        ''' </summary>
        Private OnSecondTurn As Boolean
        ''' <summary>
        ''' Chooses the mode once a key is set: True encrypts each file as Add stores it, False
        ''' leaves entries plain so Encrypt can encrypt the whole zip.
        ''' </summary>
        Public EncryptContent As Boolean
        ''' <summary>
        ''' True only while CryptKey holds a non-empty key; Decrypt clears it.
        ''' </summary>
        Private IsCrypted As Boolean

#Region "Add"
        Public Overloads Function Add(ByVal File As File) As Boolean
            Return Add(File, String.Empty)
        End Function

        ''' <summary>
        ''' Returns True when the file was stored, and False when it is Nothing, missing or failed
        ''' to store. A non-empty NewName renames the stored entry after copying.
        ''' </summary>
        Public Overloads Function Add(ByVal File As File, ByVal NewName As String) As Boolean
            Try
                If IsNothing(File) Then Return False
                If Not File.Exists Then Return False
                ' The archive receives an encrypted ".Cry" copy made beside the source. The copy
                ' is deleted once it is stored. An empty file is stored as it is and kept.
                Dim Source As File = File
                If IsCrypted AndAlso EncryptContent Then File = EncryptFile(File)

                Dim LongName As String = File.LongName
                Dim DiskFile As New Xceed.FileSystem.DiskFile(LongName)
                Dim Zipped As AbstractFile
                If Not IncludePath Then
                    ' Stored flat by file name; ZipArchiv(True) creates the zip on disk when it
                    ' does not yet exist.
                    Zipped = DiskFile.CopyTo(ZipEvents, "Compressing", ZipArchiv(True), True)
                Else
                    ' The directory is kept without its root: "C:\Data\Sub\a.txt" gives root "C:\"
                    ' and directory "C:\Data\Sub", so the entry goes into folder "Data\Sub".
                    Dim RootPath As String = System.IO.Path.GetPathRoot(LongName)
                    Dim DirPath As String = System.IO.Path.GetDirectoryName(LongName)
                    DirPath = DirPath.Substring(RootPath.Length, DirPath.Length - RootPath.Length)
                    ' A file directly under the root leaves an empty path, which becomes "\" so
                    ' the entry lands in the archive root.
                    If DirPath = String.Empty Then DirPath = "\"

                    Dim Folder As ZippedFolder = ZipArchiv(False).GetFolder(DirPath)
                    Zipped = DiskFile.CopyTo(ZipEvents, "Compressing", Folder, True)
                End If
                ' Reaching this line means the store succeeded, so the retry guard is cleared for
                ' the next call.
                OnSecondTurn = False
                If NewName > "" Then Zipped.Name = NewName
                If File IsNot Source Then File.Delete()
                Return True
            Catch ex As Exception
                ' The copy goes to the zip's own directory unless the source already lives there.
                ' In that case it goes to the temp directory, and to local application data if the
                ' source lives in the temp directory. A source and a zip that are both in C:\Logs
                ' therefore send the copy to the temp directory.
                If TryToCopyOpenFiles AndAlso Not OnSecondTurn Then
                    Dim TempDir As Dir = Me.Dir
                    If TempDir.LongName = File.Dir.LongName Then
                        TempDir = Dir.SpecialDirs.TempDir
                        If TempDir.LongName = File.Dir.LongName Then
                            TempDir = Dir.SpecialDirs.LocalApplicationData
                        End If
                    End If
                    Dim Res As Result = File.Copy(TempDir)
                    If Res.Done Then
                        ' Set before the recursive call, so a second failure on the copy falls
                        ' through to ItemError instead of copying again.
                        OnSecondTurn = True
                        Dim NewFile As File = TempDir.File(File.Name)
                        Return Add(NewFile, NewName)
                    End If
                End If

                ' The failure is reported through ItemError, and the function ends with its
                ' default value False.
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = "Compressing"
                Ev.FileName = File.Name
                Ev.Exeption = ex
                RaiseEvent ItemError(Me, Ev)
            End Try
            ' Reached only on the failure path; it clears the guard so the next Add may retry
            ' again.
            OnSecondTurn = False
        End Function

        ''' <summary>
        ''' Stores all files in one update batch. The result is False if any single Add failed, or
        ''' if a library error handler set mHasErr, which is reset first.
        ''' </summary>
        Public Overloads Function Add(ByVal Files() As File) As Boolean
            ZipArchiv(True).BeginUpdate()
            Dim HasErrors As Boolean
            mHasErr = False
            For Each File As File In Files
                If Not Add(File) Then HasErrors = True
            Next
            ZipArchiv(False).EndUpdate()
            Return Not (HasErrors Or HasErr)
        End Function

        Public Overloads Function Add(ByVal Dir As Dir) As Boolean
            Return Add(Dir, False)
        End Function

        Public Overloads Function Add(ByVal Dir As Dir, ByVal IncludeSubDirs As Boolean) As Boolean
            Return Add(Dir, String.Empty, IncludeSubDirs)
        End Function

        ''' <summary>
        ''' Filter is passed to Dir.Files, and the shorter overloads pass an empty filter. Success
        ''' is judged only by mHasErr, which the ZipEvents error handlers set; the result of each
        ''' Add is not used.
        ''' </summary>
        Public Overloads Function Add(ByVal Dir As Dir, ByVal Filter As String, ByVal IncludeSubDirs As Boolean) As Boolean
            mHasErr = False
            ZipArchiv(True).BeginUpdate()
            AddDir(Dir, Filter, IncludeSubDirs)
            ZipArchiv(False).EndUpdate()
            Return Not HasErr
        End Function


        ''' <summary>
        ''' Adds the files of Dir first, then walks each subdirectory depth-first with the same
        ''' filter when IncludeSubDirs is set. It opens no update batch itself; the Dir overloads of
        ''' Add wrap it in one.
        ''' </summary>
        Public Function AddDir(ByVal Dir As Dir, ByVal Filter As String, ByVal IncludeSubDirs As Boolean) As Boolean
            For Each File As File In Dir.Files(Filter)
                Add(File)
            Next

            If IncludeSubDirs Then
                For Each tDir As Dir In Dir.Dirs
                    AddDir(tDir, Filter, IncludeSubDirs)
                Next
            End If

            Return Not HasErr
        End Function

#Region "Crypting"
        Private mCryptKey As String = Nothing
        ''' <summary>
        ''' Any non-empty key turns encryption on. Nothing or an empty string turns it off, since
        ''' neither compares greater than "".
        ''' </summary>
        Public WriteOnly Property CryptKey() As String
            Set(ByVal value As String)
                mCryptKey = value
                IsCrypted = value > ""
            End Set
        End Property

        Private mCrypter As Security.Crypt
        ''' <summary>
        ''' The crypter is created on first use from the key held at that moment, and is then kept
        ''' for the life of this object.
        ''' </summary>
        Private Function Crypter() As Security.Crypt
            If mCrypter Is Nothing Then mCrypter = New Security.Crypt(mCryptKey)
            Return mCrypter
        End Function

        ''' <summary>
        ''' Writes an encrypted copy named by appending ".Cry", so "a.txt" becomes "a.txt.Cry". A
        ''' zero-length file is returned unchanged, which callers detect by comparing it with the
        ''' original.
        ''' </summary>
        Private Function EncryptFile(ByVal File As File) As File
            If File.Length = 0 Then Return File
            Dim Crypted As New File(File.LongName & ".Cry")
            Crypter.Encrypt(File, Crypted)
            Return Crypted
        End Function

        ''' <summary>
        ''' Reverses EncryptFile by clearing the extension, so "a.txt.Cry" is written as "a.txt". A
        ''' zero-length file is returned as it is.
        ''' </summary>
        Private Function DecryptFile(ByVal File As File) As File
            If File.Length = 0 Then Return File
            Dim Decrypted As New File(File.LongName)
            Decrypted.Ext = ""
            Crypter.Decrypt(File, Decrypted)
            Return Decrypted
        End Function

        ''' <summary>
        ''' Whole-archive encryption applies only when a key is set and EncryptContent is off, so
        ''' this method does nothing when Add already encrypted the entries.
        ''' </summary>
        Public Shadows Function Encrypt() As ZipFile
            If IsCrypted AndAlso Not EncryptContent Then
                Dim EFH As File = EncryptFile(Me)
                If Not EFH Is Nothing Then
                    Encrypt = New ZipFile(EFH)
                    ' The plain zip is deleted and this object is pointed at the ".Cry" file, and the
                    ' archive object is opened anew from there. The same instance is always returned.
                    Me.Delete()
                    Me.LongName = Encrypt.LongName
                    mZipArchive = Nothing
                End If
            End If
            Encrypt = Me
        End Function

        ''' <summary>
        ''' A zip whose own name ends in ".Cry" is decrypted as a whole file, and any other zip has
        ''' its ".Cry" entries decrypted in place. In both cases the key is cleared at the end, so
        ''' later extractions return entries as they are stored.
        ''' </summary>
        Public Shadows Function Decrypt() As ZipFile
            If IsCrypted Then
                If IsExt("Cry") Then
                    Dim DFH As File = DecryptFile(Me)
                    If Not DFH Is Nothing Then
                        Decrypt = New ZipFile(DFH)
                        Me.Delete()
                        Me.LongName = Decrypt.LongName
                        mZipArchive = Nothing
                    End If
                Else
                    DecryptContent()
                End If
            End If
            CryptKey = Nothing
            Decrypt = Me
        End Function

        ''' <summary>
        ''' Each ".Cry" entry is extracted to the temp directory through File, which already
        ''' decrypts it. The encrypted entry is then deleted and the plain file stored back into the
        ''' same archive folder, all inside one update batch. The temporary plain file is deleted
        ''' whether or not storing it succeeded.
        ''' </summary>
        Private Sub DecryptContent()
            If Not IsCrypted Then Exit Sub

            ZipArchiv(False).BeginUpdate()
            Dim TempDir As Dir = Application.Directories.TempDir
            ' The id list is built once before the loop, so entries deleted and added inside it do
            ' not change which entries are visited.
            For Each Id As FileId In FileIds()
                If Id.IsExt("Cry") Then
                    Dim PlainFile As File = File(Id.LongName, TempDir)
                    If Not PlainFile Is Nothing Then
                        Try
                            Me.Delete(Id.LongName)
                            ' Read before the extension is cleared, which drops the "\" of a root
                            ' entry.
                            Dim DestFolder As String = Id.Path
                            Id.Ext = ""
                            Dim SourceName As String = Id.LongName
                            Dim DiskFile As New Xceed.FileSystem.DiskFile(PlainFile.LongName)
                            ' Entry paths start with "\". The leading separator is dropped for
                            ' GetFolder; a root entry's path is empty and means the root.
                            If DestFolder.Length > 1 Then DestFolder = Id.Path.Substring(1)
                            Dim Folder As ZippedFolder = ZipArchiv(False).GetFolder(DestFolder)
                            DiskFile.CopyTo(ZipEvents, "Compressing", Folder, True)
                        Catch ex As Exception
                            Dim Ev As New ZipFileEventArgs
                            Ev.Operation = "Decrypting"
                            Ev.FileName = PlainFile.Name
                            Ev.Exeption = ex
                            RaiseEvent ItemError(Me, Ev)
                        End Try
                        PlainFile.Delete()
                    End If
                End If
            Next
            ZipArchiv(False).EndUpdate()
        End Sub

#End Region

        ''' <summary>
        ''' Shared by every library call here. The text given with each call comes back as UserData
        ''' in the handlers and becomes the Operation of the raised event.
        ''' </summary>
        Private WithEvents ZipEvents As New Xceed.Zip.ZipEvents

        ''' <summary>
        ''' True after a library error handler fired since the last reset; Add, the Dir overloads,
        ''' File and AbstractFile reset it before their work.
        ''' </summary>
        Public ReadOnly Property HasErr() As Boolean
            Get
                Return mHasErr
            End Get
        End Property

        ''' <summary>
        ''' Raised for each progress step, with totals over all items. CopiedFile is overwritten on
        ''' every step with the target's full name, so after a copy it names the last item written,
        ''' which File and AbstractFile return.
        ''' </summary>
        Public Sub ZipEvents_ItemProgression(ByVal sender As Object, ByVal e As ItemProgressionEventArgs) Handles ZipEvents.ItemProgression
            If Not e.CurrentItem Is Nothing Then
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = e.UserData
                Ev.FileName = e.CurrentItem.Name
                Ev.PercentProcessed = e.AllItems.Percent
                Ev.BytesProcessed = e.AllItems.Processed
                Ev.BytesTotal = e.AllItems.Total

                RaiseEvent Progression(Me, Ev)
                CopiedFile = New File(e.TargetItem.FullName)
            End If
        End Sub

        Private mHasErr As Boolean
        ''' <summary>
        ''' Only failures on zipped entries are counted. They are reported through Progression with
        ''' Exeption set, and mHasErr makes the running operation report failure.
        ''' </summary>
        Public Sub ZipEvents_ItemException(ByVal sender As Object, ByVal e As ItemExceptionEventArgs) Handles ZipEvents.ItemException
            If TypeOf e.CurrentItem Is ZippedFile Then
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = e.UserData
                Ev.FileName = e.CurrentItem.Name
                Ev.Exeption = e.Exception
                RaiseEvent Progression(Me, Ev)
                mHasErr = True
            End If
        End Sub

        ''' <summary>
        ''' Reacts only when the library has already chosen to fail: the event is reported and
        ''' mHasErr is set. Spanning is turned off in ZipArchiv.
        ''' </summary>
        Public Sub ZipEvents_DiskRequired(ByVal sender As Object, ByVal e As DiskRequiredEventArgs) Handles ZipEvents.DiskRequired
            If e.Action = DiskRequiredAction.Fail Then
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = e.UserData
                Ev.FileName = e.CurrentItem.Name
                Ev.Exeption = New Exception("Disk Required")

                RaiseEvent Progression(Me, Ev)
                e.Action = DiskRequiredAction.Fail
                mHasErr = True
            End If
        End Sub

#End Region
#Region "Extract"
        ''' <summary>
        ''' Progression carries library progress and per-entry library errors; ItemError carries
        ''' exceptions caught in this class's own methods.
        ''' </summary>
        Public Event Progression(ByVal sender As Object, ByVal e As ZipFileEventArgs)
        Public Event ItemError(ByVal sender As Object, ByVal e As ZipFileEventArgs)

#Region "Single File"
        ''' <summary>
        ''' With no destination, the entry is written into the zip's own directory.
        ''' </summary>
        Public Shadows Function Extract(ByVal FileName As String) As File
            Return File(FileName)
        End Function

        Public Shadows Function Extract(ByVal FileName As String, ByVal DestinationDir As Dir) As File
            Return File(FileName, DestinationDir.LongName)
        End Function

        Public Shadows Function Extract(ByVal FileName As String, ByVal DestinationDir As String) As File
            Return File(FileName, DestinationDir)
        End Function
#End Region

        ''' <summary>
        ''' Extracts every file entry with no name filter; an empty destination means the zip's own
        ''' directory.
        ''' </summary>
        Public Shadows Function ExtractAll() As Files
            Return ExtractAll(String.Empty)
        End Function

        Public Shadows Function ExtractAll(ByVal DestinationDir As Dir) As Files
            Return ExtractAll(DestinationDir.LongName)
        End Function

        Public Shadows Function ExtractAll(ByVal DestinationDir As String) As Files
            Return Files(String.Empty, DestinationDir)
        End Function

        ''' <summary>
        ''' Index counts files over all folders, in the order GetFiles returns them. An index out of
        ''' range, or any error, gives Nothing.
        ''' </summary>
        Public Shadows Function File(ByVal Index As Integer) As File
            Try
                Dim Items() As FileSystemItem = ZipArchiv(False).GetFiles(True)
                If Index >= 0 And Index < Items.Length Then
                    Return File(Items(Index).FullName)
                End If
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        Public Shadows Function File(ByVal Name As String) As File
            Return Me.File(Name, String.Empty)
        End Function

        Public Shadows Function File(ByVal Name As String, ByVal DestinationDir As Dir) As File
            Return File(Name, DestinationDir.LongName)
        End Function

        ''' <summary>
        ''' Returns the extracted file on disk, decrypted when a key is set and the entry ends in
        ''' ".Cry". It returns Nothing when the zip is empty, the name is Nothing, a library error
        ''' is reported or an exception is caught.
        ''' </summary>
        Public Shadows Function File(ByVal Name As String, ByVal DestinationDir As String) As File
            If IsEmpty Then Return Nothing
            If IsNothing(Name) Then Return Nothing

            Try
                ' "Data\Sub\a.txt" becomes "a.txt", so the entry is looked up at the archive root.
                If Not IncludePath Then
                    Dim Id As New FileId(Name)
                    Name = Id.Name
                End If

                If DestinationDir = "" Then DestinationDir = Me.Path
                Dim Folder As AbstractFolder = FolderOf(Name)

                Dim FileItem As New FileId(Name)
                ' Each path element is appended to the destination: "D:\Out" with "Data\Sub\a.txt"
                ' becomes "D:\Out\Data\Sub", rebuilding the entry's tree below it.
                If Me.IncludePath AndAlso FileItem.Path > "" Then
                    Dim BaseDir As String = DestinationDir
                    Dim FilePath As New FileId(FileItem.Path)
                    For Each Element As String In FilePath.Elements
                        If DestinationDir.EndsWith("\") Then
                            DestinationDir &= Element
                        Else
                            DestinationDir &= "\" & Element
                        End If
                    Next
                    ' Elements such as ".." can lead above BaseDir. "D:\Out" with "..\x" resolves
                    ' to "D:\x" and is refused with an IOException, which ends in ItemError.
                    If Not IsInsideFolder(BaseDir, DestinationDir) Then
                        Throw New System.IO.IOException("Entry path leaves the destination folder: " & Name)
                    End If
                End If

                Dim DestDir As New DiskFolder(DestinationDir)

                CopiedFile = Nothing
                mHasErr = False
                ' Copies only this folder, not its subfolders, replacing existing files and
                ' filtered by the bare entry name.
                Folder.CopyFilesTo(ZipEvents, "Extracting", DestDir, False, True, FileItem.Name)
                ' mHasErr is reset above, so only an error of this extraction returns Nothing.
                If mHasErr Then Return Nothing
                If IsCrypted And CopiedFile.IsExt("Cry") Then
                    Dim DF As File = CopiedFile
                    CopiedFile = DecryptFile(DF)
                    DF.Delete()
                End If
                Return CopiedFile

            Catch ex As Exception
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = "Extracting"
                Ev.FileName = Name
                Ev.Exeption = ex
                RaiseEvent ItemError(Me, Ev)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Compares full paths case-insensitively after trimming trailing separators. The separator
        ''' added to the base keeps sibling names apart: "C:\Out\x" is inside "C:\Out", but
        ''' "C:\Outside\x" does not start with "C:\Out\" and is refused.
        ''' </summary>
        Private Shared Function IsInsideFolder(ByVal BaseFolder As String, ByVal Target As String) As Boolean
            Dim BaseFull As String = System.IO.Path.GetFullPath(BaseFolder).TrimEnd("\"c, "/"c)
            Dim TargetFull As String = System.IO.Path.GetFullPath(Target).TrimEnd("\"c, "/"c)
            If String.Equals(BaseFull, TargetFull, StringComparison.OrdinalIgnoreCase) Then Return True
            Return TargetFull.StartsWith(BaseFull & System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Copies matching entries, subfolders included, into an in-memory folder named after the
        ''' destination or the zip's own path rather than to disk. It returns what the progress
        ''' handler recorded in CopiedFile, or Nothing on error, and does no decryption.
        ''' </summary>
        Public Function AbstractFile(ByVal Name As String, ByVal DestinationDir As String) As File
            If IsEmpty Then Return Nothing
            If IsNothing(Name) Then Return Nothing

            Try
                If IsNothing(DestinationDir) Then DestinationDir = String.Empty
                Dim DestDir As AbstractFolder
                If DestinationDir.Equals(String.Empty) Then
                    DestDir = New MemoryFolder(Me.Path)
                Else
                    DestDir = New MemoryFolder(DestinationDir)
                End If

                CopiedFile = Nothing
                mHasErr = False
                ZipArchiv(False).CopyFilesTo(ZipEvents, "Extracting", DestDir, True, True, Name)
                If mHasErr Then Return Nothing

                Return CopiedFile

            Catch ex As Exception
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = "Extracting"
                Ev.FileName = Name
                Ev.Exeption = ex
                RaiseEvent ItemError(Me, Ev)
            End Try

            Return Nothing
        End Function

        Private CopiedFile As File
        ''' <summary>
        ''' FileNames returns the bare names of file entries, FileLongNames their full paths, and
        ''' DirNames the full paths of folders.
        ''' </summary>
        Public Function FileNames() As String()
            Return GetNames(False)
        End Function

        Public Function FileLongNames() As String()
            Return GetLongNames(False)
        End Function

        Public Function DirNames() As String()
            Return GetLongNames(True)
        End Function

        ''' <summary>
        ''' Walks all items recursively and keeps the bare name of each file, or of each folder, as
        ''' asked. The array starts empty and grows by one per match, so an archive that cannot be
        ''' read gives an empty array rather than Nothing. An error midway returns what was gathered
        ''' so far.
        ''' </summary>
        Private Function GetNames(ByVal IsFolders As Boolean) As String()
            Dim i As Integer
            Dim R(-1) As String
            Try
                Dim Items() As FileSystemItem = ZipArchiv(False).GetItems(True)
                If Not IsNothing(Items) Then
                    For Each Item As FileSystemItem In Items
                        Dim Add As Boolean = False
                        If IsFolders Then
                            Add = TypeOf Item Is AbstractFolder
                        Else
                            Add = TypeOf Item Is AbstractFile
                        End If
                        If Add Then
                            ReDim Preserve R(i)
                            R(i) = Item.Name
                            i += 1
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
            Return R
        End Function

        ''' <summary>
        ''' Same walk as GetNames, but keeps each full name with its folder path.
        ''' </summary>
        Private Function GetLongNames(ByVal IsFolders As Boolean) As String()
            Dim i As Integer
            Dim R(-1) As String
            Try
                Dim Items() As FileSystemItem = ZipArchiv(False).GetItems(True)
                If Not IsNothing(Items) Then
                    For Each Item As FileSystemItem In Items
                        Dim Add As Boolean = False
                        If IsFolders Then
                            Add = TypeOf Item Is AbstractFolder
                        Else
                            Add = TypeOf Item Is AbstractFile
                        End If
                        If Add Then
                            ReDim Preserve R(i)
                            R(i) = Item.FullName
                            i += 1
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
            Return R
        End Function

        ''' <summary>
        ''' Wraps each full name in a FileId, in the same order.
        ''' </summary>
        Private Function GetIds(ByVal IsFolders As Boolean) As FileId()
            Dim i As Integer
            Dim R(-1) As FileId
            Dim Names() As String = GetLongNames(IsFolders)
            If Names.Length = 0 Then Return R
            ReDim R(Names.Length - 1)
            For Each Name As String In Names
                R(i) = New FileId(Name)
                i += 1
            Next
            Return R
        End Function

        Public Function FileIds() As FileId()
            Return GetIds(False)
        End Function

        Public Function DirIds() As FileId()
            Return GetIds(True)
        End Function

        Public Function Files() As Files
            Return Files(String.Empty)
        End Function

        Public Function Files(ByVal Pattern As String) As Files
            Return Files(Pattern, String.Empty)
        End Function

        Public Function Files(ByVal Pattern As String, ByVal DestinationDir As Dir) As Files
            Return Files(Pattern, DestinationDir.LongName)
        End Function

        ''' <summary>
        ''' Each match is extracted through File to the given destination and added to the result;
        ''' with an empty destination, files go next to the zip.
        ''' </summary>
        Public Function Files(ByVal Pattern As String, ByVal DestinationDir As String) As Files
            Dim OnPattern As Boolean = Pattern > ""
            Files = New Files
            For Each FileId As FileId In FileIds()
                Dim CanAdd As Boolean = True
                ' VB Like pattern, compared case-insensitively against the name only. "*.*"
                ' matches only names that contain a dot; ExtractAll passes no pattern.
                If OnPattern Then CanAdd = FileId.Name.ToLower Like Pattern.ToLower
                If CanAdd Then Files.Add(File(FileId.LongName, DestinationDir))
            Next
        End Function

#End Region
#Region "Zip Related Functions"

        Public Sub New(ByVal File As File)
            MyBase.New(File.LongName)
            Initialize()
        End Sub

        Public Sub New(ByVal FileName As String)
            MyBase.New(FileName)
            Initialize()
        End Sub

        Public Sub New(ByVal FileId As FileId)
            MyBase.New(FileId)
            Initialize()
        End Sub

        ''' <summary>
        ''' Called by every constructor, so the licence key is in place before ZipArchiv opens the
        ''' archive.
        ''' </summary>
        Private Sub Initialize()
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-ZIP-LICENSE-KEY"
        End Sub


        Private mPassword As String = Nothing
        ''' <summary>
        ''' The value is stored for later and, when the archive object already exists, applied to it
        ''' at once; ZipArchiv applies the stored value when it builds the object. The same value
        ''' serves for both encryption and decryption.
        ''' </summary>
        Public WriteOnly Property Password() As String
            Set(ByVal value As String)
                mPassword = value
                If Not mZipArchive Is Nothing Then
                    ZipArchiv(False).DefaultEncryptionPassword = value
                    ZipArchiv(False).DefaultDecryptionPassword = value
                End If
            End Set
        End Property

        Private mZipArchive As Xceed.Zip.ZipArchive
        ''' <summary>
        ''' The archive object is built once and cached, and built anew after the zip is renamed.
        ''' CreateIt only matters when it is built, where True creates an empty file on disk if none
        ''' exists.
        ''' </summary>
        Private Function ZipArchiv(Optional ByVal CreateIt As Boolean = False) As Xceed.Zip.ZipArchive
            If IsNothing(mZipArchive) Then
                Dim ZippedFile As New Xceed.FileSystem.DiskFile(LongName)
                If Not ZippedFile.Exists And CreateIt Then ZippedFile.Create()
                mZipArchive = New Xceed.Zip.ZipArchive(ZippedFile)
                mZipArchive.DefaultCompressionLevel = CompressionLevel.Highest
                mZipArchive.DefaultCompressionMethod = CompressionMethod.Deflated

                If Not IsNothing(mPassword) Then
                    mZipArchive.DefaultEncryptionPassword = mPassword
                    ' mZipArchive is already assigned at this point, so this call returns the same
                    ' object without building another.
                    ZipArchiv(False).DefaultDecryptionPassword = mPassword
                End If
                mZipArchive.AllowSpanning = False
            End If
            Return mZipArchive
        End Function


        ''' <summary>
        ''' Counts file entries across all folders; folders themselves are not counted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return ZipArchiv(False).GetFiles(True).Length
            End Get
        End Property

        ''' <summary>
        ''' Lets callers batch changes made through several calls. BeginUpdate creates the zip file
        ''' if it is missing.
        ''' </summary>
        Public Sub BeginUpdate()
            ZipArchiv(True).BeginUpdate(ZipEvents, "BeginUpdate")
        End Sub

        Public Sub EndUpdate()
            ZipArchiv(False).EndUpdate(ZipEvents, "EndUpdate")
        End Sub

        ''' <summary>
        ''' Finds the entry through ZippedFile and deletes it when found. A name that matches
        ''' nothing is ignored, and exceptions go to ItemError.
        ''' </summary>
        Public Overloads Function Delete(ByVal FileName As String) As Boolean
            Try
                Dim File As Xceed.FileSystem.AbstractFile = ZippedFile(FileName)
                If Not File Is Nothing Then File.Delete()

            Catch ex As Exception
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = "Delete Zip File"
                Ev.FileName = FileName
                Ev.Exeption = ex
                RaiseEvent ItemError(Me, Ev)
            End Try
        End Function

        ''' <summary>
        ''' Resolves the folder part of the name with FolderOf, then looks up the bare name within
        ''' that folder.
        ''' </summary>
        Public Function ZippedFile(ByVal Name As String) As Xceed.FileSystem.AbstractFile
            If IsEmpty Then Return Nothing
            If IsNothing(Name) Then Return Nothing

            Try
                ZippedFile = FolderOf(Name).GetFile(New FileId(Name).Name)

            Catch ex As Exception
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = "Get ZippedFile"
                Ev.FileName = Name
                Ev.Exeption = ex
                RaiseEvent ItemError(Me, Ev)
                Return Nothing
            End Try
        End Function

        Public Function ZippedFiles() As Xceed.FileSystem.AbstractFile()
            If IsEmpty Then Return Nothing
            If IsNothing(Name) Then Return Nothing

            Try
                ZippedFiles = ZipArchiv(False).GetFiles(ZipEvents, "Get ZippedFiles", True)
            Catch ex As Exception
                Dim Ev As New ZipFileEventArgs
                Ev.Operation = "Get ZippedFile"
                Ev.FileName = Name
                Ev.Exeption = ex
                RaiseEvent ItemError(Me, Ev)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Walks from the archive root one folder per path element: "Data\Sub\a.txt" resolves to
        ''' the root, then "Data", then "Sub". A name with no path gives the root itself.
        ''' </summary>
        Private Function FolderOf(ByVal FileName As String) As AbstractFolder
            FolderOf = ZipArchiv(False)
            Dim Id As New FileId(FileName)
            If Id.Path > "" Then
                Dim PathId As New FileId(Id.Path)
                For Each Element As String In PathId.Elements
                    FolderOf = FolderOf.GetFolder(Element)
                Next
            End If
            Return FolderOf
        End Function

#End Region
#Region "Zip File Date"

        Public Shadows Function GetDateInName() As Date
            Return GetDateInName(0)
        End Function

        Public Shadows Function GetDateInName(ByVal NamePartIndex As Short) As Date
            Return GetDateInName(NamePartIndex, Time.Dates.DateSeparator)
        End Function

        ''' <summary>
        ''' Reads the date from the "_"-separated name part at the index. With "-" as separator the
        ''' part looks like "2024-03-15 14-30-05". With Char.MinValue it looks like "20240315
        ''' 143005" and is first spread back into "2024/03/15 14:30:05", using the time separator. A
        ''' part that is not a valid date leaves the default Date value.
        ''' </summary>
        Public Shadows Function GetDateInName(ByVal NamePartIndex As Short, ByVal DateSeparator As Char) As Date
            Dim NameDate As String = NamePart(NamePartIndex, "_"c)
            If NameDate > "" Then
                Dim Separator As String = ""
                If Not DateSeparator.Equals(Char.MinValue) Then Separator = DateSeparator.ToString
                If Separator = String.Empty Then
                    Dim TimeSeparator As Char = Time.Dates.TimeSeparator
                    NameDate = String.Concat(NameDate.Substring(0, 4), "/", NameDate.Substring(4, 2), "/", NameDate.Substring(6, 2), " ", NameDate.Substring(9, 2), TimeSeparator, NameDate.Substring(11, 2), TimeSeparator, NameDate.Substring(13, 2))
                End If
                ' Characters from position 11 on hold the time. With a separator, its occurrences
                ' there are swapped for the time separator, so "14-30-05" becomes "14:30:05".
                Dim TimeOnly As String = NameDate.Substring(11)
                If TimeOnly > "" And Not DateSeparator.Equals(Char.MinValue) Then
                    TimeOnly = TimeOnly.Replace(DateSeparator, Time.Dates.TimeSeparator)
                End If
                NameDate = NameDate.Substring(0, 10)
                ' Rewritten as year-month-day, "2024/03/15" to "2024-03-15", which IsDate and
                ' DateValue read the same way under every culture.
                NameDate = String.Concat(NameDate.Substring(0, 4), "-", NameDate.Substring(5, 2), "-", NameDate.Substring(8, 2))
                If IsDate(NameDate) Then
                    If IsDate(TimeOnly) Then
                        Dim DatePart As Date = DateValue(NameDate)
                        Dim TimePart As Date = TimeValue(TimeOnly)
                        ' TimeValue carries no date, so its ToOADate is the fraction of a day (0.5
                        ' for 12:00), which AddDays adds onto the date.
                        GetDateInName = DatePart.AddDays(TimePart.ToOADate)
                    Else
                        ' An unreadable time part yields the date at midnight.
                        Return DateValue(NameDate)
                    End If
                End If
            End If
        End Function


        Public Shadows Sub SetDateInName()
            SetDateInName(0)
        End Sub

        Public Shadows Sub SetDateInName(ByVal DateAndTime As Date)
            SetDateInName(0, DateAndTime, "yyyy/MM/dd HH/mm/ss", Time.Dates.DateSeparator)
        End Sub

        Public Shadows Sub SetDateInName(ByVal NamePartIndex As Short)
            SetDateInName(NamePartIndex, Time.Dates.DateSeparator)
        End Sub

        Public Shadows Sub SetDateInName(ByVal NamePartIndex As Short, ByVal DateSeparator As Char)
            SetDateInName(NamePartIndex, Now, "yyyy/MM/dd HH/mm/ss", DateSeparator)
        End Sub

        ''' <summary>
        ''' Writes DateAndTime into the "_"-separated name part at the index, then renames the zip
        ''' to match. Occurrences of Time.Dates.DateSeparator in the short name are then replaced by
        ''' DateSeparator, or removed when it is Char.MinValue. With "/" as that separator, the
        ''' result is for example "20240315 143005".
        ''' </summary>
        Public Shadows Sub SetDateInName(ByVal NamePartIndex As Short, ByVal DateAndTime As Date, ByVal vbDateFormat As String, ByVal DateSeparator As Char)
            Dim AddDate As String = Format(DateAndTime, vbDateFormat)
            Dim FileId As New FileId(Name)
            ' When the slot is taken, every part from the index up is copied one place to the right
            ' before the date is written. "Report_A" with index 0 becomes "<date>_Report_A".
            Dim InsertToIndex As Boolean = FileId.NamePart(NamePartIndex, "_"c) > ""
            If InsertToIndex Then
                Dim FileIdWithEmptyIndex As New FileId(FileId.Name)
                Dim i As Short = NamePartIndex
                While FileId.NamePart(i, "_"c) > ""
                    FileIdWithEmptyIndex.NamePart(i + 1, "_"c) = FileId.NamePart(i, "_"c)
                    i += 1
                End While
                FileId = FileIdWithEmptyIndex
            End If
            FileId.NamePart(NamePartIndex, "_"c) = AddDate
            Dim Separator As String = String.Empty
            If Not DateSeparator.Equals(Char.MinValue) Then Separator = DateSeparator.ToString
            FileId.ShortName = FileId.ShortName.Replace(Time.Dates.DateSeparator, Separator)
            ' Renames the zip on disk; the archive object is opened anew under the new name.
            Rename(FileId.Name)
            mZipArchive = Nothing
        End Sub


#End Region

        ''' <summary>
        ''' Carries one report to Progression or ItemError. Operation is the text given to the
        ''' library call or the method's own label, the byte counts and percent come only from
        ''' progress steps, and Exeption is set only on failures.
        ''' </summary>
        Public Class ZipFileEventArgs
            Public Operation As String
            Public FileName As String
            Public BytesTotal As Long
            Public BytesProcessed As Long
            Public PercentProcessed As Byte
            Public Exeption As Exception
        End Class
    End Class

End Namespace
