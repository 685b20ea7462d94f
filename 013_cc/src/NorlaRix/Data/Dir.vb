' Wraps a folder path as an object that lists, creates, copies, synchronizes, deletes and watches
' the folder on disk. Child paths are built from FileDir, which is LongName plus a backslash.
' DirectoryInfo is rebuilt on every access, so disk state is never cached between calls. Most
' operations catch exceptions and leave the message in LastErr, so callers check return values and
' LastErr instead of catching. Copy recurses through Dirs and Files, SyncDir copies only the
' top-level files that fail File.Verify, and an optional FileSystemWatcher forwards changes as
' DirectoryChanged events.
Imports io = System.IO
Imports System.Security

Namespace NorlaRix.Data
    Public Class Dir
        Inherits FileId

#Region "Constructors, Properties, Indizes"

        ''' <summary>
        ''' Holds the message of the last caught failure; nothing here clears it, so a stale message
        ''' can remain after later successful calls.
        ''' </summary>
        Public LastErr As String
        Private mFileDir As String

#End Region

#Region "Constructors, Properties, Indizes"

        Sub New(DirName As String)
            MyBase.New(DirName)
        End Sub

        ''' <summary>
        ''' Built from FileId.Path, the same value Parent uses for the enclosing folder.
        ''' </summary>
        Public Sub New(FileId As FileId)
            MyBase.New(FileId.Path)
        End Sub

        Public Sub New(File As File)
            MyBase.New(File.Path)
        End Sub

        ''' <summary>
        ''' Copies only LongName; Clone relies on this.
        ''' </summary>
        Public Sub New(Dir As Dir)
            MyBase.New(Dir.LongName)
        End Sub

        ''' <summary>
        ''' Deletes temp files here, then repeats inside a sub folder named temp, and so on down
        ''' through temp\temp for as long as such folders exist.
        ''' </summary>
        Sub DeleteTempFiles()
            Dim TempDir As Dir

            ' Covers both "x.tmp" and names with ".tmp." inside, such as "x.tmp.1". Windows' "*.tmp"
            ' also matches longer extensions such as ".tmpl", so the name's end is checked.
            For Each File As File In Files("*.tmp")
                If File.LongName.EndsWith(".tmp", StringComparison.OrdinalIgnoreCase) Then File.Delete()
            Next

            For Each File As File In Files("*.tmp.*")
                File.Delete()
            Next

            ' Item never returns Nothing and never checks the disk, so the Exists test is what
            ' ends the recursion.
            TempDir = Item("temp")
            If TempDir.Exists Then TempDir.DeleteTempFiles()
        End Sub

#Region "Object"

        Public ReadOnly Property Exists() As Boolean
            Get
                ' An empty LongName makes FileDir just "\", which resolves to the current drive's
                ' root and exists, so the name test is needed as well.
                Return (DirectoryInfo.Exists And LongName > "")
            End Get
        End Property

        Public ReadOnly Property DirectoryInfo As io.DirectoryInfo
            Get
                ' FileDir's trailing backslash is harmless here, and relative names resolve
                ' against the process's current directory at the time of the call.
                Return New io.DirectoryInfo(IO.Path.GetFullPath(FileDir))
            End Get
        End Property

        Public ReadOnly Property PrevDir() As Dir
            Get
                Return Parent
            End Get
        End Property

        Public ReadOnly Property Parent As Dir
            Get
                ' Returns Nothing when the inherited Path is empty.
                If Path > "" Then Return New Dir(Path)
                Return Nothing
            End Get
        End Property

#End Region

#Region "Sub Directories"

        Default Public Shadows ReadOnly Property Item(SubDirName As String) As Dir
            Get
                ' A path with backslashes is walked one segment at a time, and empty segments are
                ' skipped, so "a\\b\" gives the same folder as "a\b". Existence is not checked.
                If SubDirName.IndexOf("\") < 0 Then
                    Return New Dir(FileDir + SubDirName)
                Else
                    Dim Dir As Dir = Me
                    For Each DirName As String In SubDirName.Split("\"c)
                        If DirName > "" Then Dir = Dir.Item(DirName)
                    Next
                    Return Dir
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same as the default Item: the sub folder of that name.
        ''' </summary>
        Public Overloads ReadOnly Property Dir(SubDirName As String) As Dir
            Get
                Return Item(SubDirName)
            End Get
        End Property

        ''' <summary>
        ''' Lists every sub folder just to count them; a missing or unreadable folder gives False
        ''' through IsEmpty.
        ''' </summary>
        ReadOnly Property HasDirs As Boolean
            Get
                Return Dirs.Count > 0
            End Get
        End Property

        ReadOnly Property Dirs As Dirs
            Get
                Return Dirs(Nothing)
            End Get
        End Property

        ReadOnly Property Dirs(SearchPattern As String) As Dirs
            Get

                Dim mDirs As New Dirs

                ' IsEmpty is True for a missing folder, so GetDirectories only runs on an existing
                ' folder that has content.
                If Not IsEmpty Then

                    Dim mDirName As String = LongName
                    ' In VB, Nothing compares equal to "", so Nothing and empty text both select
                    ' the match-all pattern.
                    If SearchPattern = "" Then SearchPattern = "*.*"
                    For Each oDirectoryInfo As io.DirectoryInfo In DirectoryInfo.GetDirectories(SearchPattern)
                        ' With no matches an empty list is returned, never Nothing.
                        mDirs.Add(New Dir(oDirectoryInfo.FullName))
                    Next

                End If

                Return mDirs

            End Get
        End Property

#End Region

#Region "Files"

        ''' <summary>
        ''' Deletes every file of the folder; sub folders stay.
        ''' </summary>
        Sub DeleteFiles()
            DeleteFiles(Nothing)
        End Sub

        ''' <summary>
        ''' The pattern follows the wildcard rules of DirectoryInfo.GetFiles; Nothing or empty text
        ''' deletes every file.
        ''' </summary>
        Sub DeleteFiles(Pattern As String)

            For Each File As File In Files(Pattern)
                File.Delete()
            Next

        End Sub

        ReadOnly Property Files As Files
            Get
                Return Files(Nothing)
            End Get
        End Property

        ReadOnly Property Files(SearchPattern As String) As Files
            Get

                Dim mFiles As New Files

                If Not IsEmpty And Exists Then

                    Dim mDirName As String = LongName
                    If SearchPattern = "" Then SearchPattern = "*.*"
                    ' Only files directly in this folder are returned, because GetFiles is called
                    ' without a search option.
                    For Each oFileInfo As io.FileInfo In DirectoryInfo.GetFiles(SearchPattern)
                        mFiles.Add(New File(oFileInfo.FullName))
                    Next

                End If

                Return mFiles

            End Get
        End Property

#End Region

#Region "State"

        ''' <summary>
        ''' True also when listing throws, for example on denied access. The message goes to
        ''' LastErr, and Dirs, Files, VerifyFiles and SyncDir then treat the folder as having
        ''' nothing.
        ''' </summary>
        ReadOnly Property IsEmpty() As Boolean
            Get

                If Not Exists Then
                    Return True
                ElseIf Exists Then
                    Try
                        Return ((DirectoryInfo.GetFiles.Length = 0 _
                                And DirectoryInfo.GetDirectories.Length = 0))
                    Catch ex As Exception
                        LastErr = ex.Message
                        Return True
                    End Try
                Else
                    Return True
                End If

            End Get

        End Property

#End Region

        Overrides Function ToString() As String
            Dim s As String = MyBase.ToString
            s &= "Exists:  " & Exists.ToString & vbCrLf
            ' Files.Count lists the folder on disk every time ToString is called.
            s &= "Files:  " & Files.Count & vbCrLf
            Return s
        End Function

        ReadOnly Property Equals(Dir As Dir) As Boolean
            Get
                ' Two folders count as the same when both exist and their creation times match to
                ' the tick; names are not compared. When either is missing, the unassigned result
                ' stays False.
                Dim diSource As io.DirectoryInfo = DirectoryInfo
                If diSource.Exists Then
                    Dim diTarget As New io.DirectoryInfo(Dir.LongName)
                    If diTarget.Exists Then
                        Equals = diSource.CreationTime.Ticks = diTarget.CreationTime.Ticks
                    End If
                End If
            End Get
        End Property

#End Region

#Region "Static Methods"

        ''' <summary>
        ''' Adds "\" to LongName
        ''' </summary>
        ReadOnly Property FileDir As String
            Get
                ' Item, File and the copy targets all build child paths as FileDir plus a name.
                Return LongName & "\"
            End Get
        End Property

        Overloads Shared ReadOnly Property CurDir() As Dir
            Get
                ' Each access takes a new snapshot of the process's current directory.
                Return New Dir(System.Environment.CurrentDirectory)
            End Get
        End Property

        ''' <summary>
        ''' Folders of the system and of the user.
        ''' </summary>
        Public Class SpecialDirs
            ''' <summary>
            ''' Each property builds a new Dir from the system location as it is at the time of the
            ''' call.
            ''' </summary>
            Public Shared ReadOnly Property TempDir As Dir
                Get
                    Return New Dir(io.Path.GetTempPath)
                End Get
            End Property

            Public Shared ReadOnly Property LocalApplicationData As Dir
                Get
                    Return New Dir(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
                End Get
            End Property

            Public Shared ReadOnly Property DesktopDirectory As Dir
                Get
                    Return New Dir(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
                End Get
            End Property
        End Class

        Public Function Clone() As Dir
            ' Only LongName is carried over; the watcher, tree item, LastErr, alias and
            ' description start fresh.
            Return New Dir(Me)
        End Function

        ''' <summary>
        ''' Names are compared case-insensitively. Two Nothing references are equal, and Nothing
        ''' never equals a folder.
        ''' </summary>
        Public Shared Operator =(Dir1 As Dir, Dir2 As Dir) As Boolean
            If Dir1 Is Nothing OrElse Dir2 Is Nothing Then Return Dir1 Is Dir2
            ' Only the text is compared, so "C:\Data" and "C:\Data\", or a relative and an
            ' absolute name for the same folder, are unequal.
            Return Dir1.LongName.ToLower = Dir2.LongName.ToLower
        End Operator

        Public Shared Operator <>(Dir1 As Dir, Dir2 As Dir) As Boolean
            Return Not Dir1 = Dir2
        End Operator

#End Region

#Region "Public Methods"

#Region "Menus"

        Sub Show()
            Try
                If Exists Then
                    Dim LongName As String = Me.LongName
                    ' Off Windows the desktop's opener (xdg-open) shows the folder.
                    If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & DirectoryInfo.FullName & """") : Exit Sub
                    ' The quotes keep a path with spaces together as one argument for Explorer.
                    If Not LongName.StartsWith("""") Then LongName = """" & LongName & """"
                    Shell("Explorer.exe " & LongName, AppWinStyle.NormalFocus)
                Else
                    LastErr = "Directory does not exist"
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' ObjectInherit without ContainerInherit lets files in this folder inherit the new rule,
        ''' but sub folders do not. Unlike the rest of this class, errors are shown in a message box
        ''' instead of being stored in LastErr.
        ''' </summary>
        Overloads Sub AddDirectorySecurity(Account As Principal.IdentityReference,
                                           Rights As AccessControl.FileSystemRights,
                                           ControlType As AccessControl.AccessControlType)

            ' Create a new DirectoryInfo object.
            Try

                Dim dInfo As New io.DirectoryInfo(LongName)

                ' Get a DirectorySecurity object that represents the 
                ' current security settings.
                Dim dSecurity As AccessControl.DirectorySecurity = dInfo.GetAccessControl()

                ' Add the FileSystemAccessRule to the security settings. 
                Dim FileSystemAccessRule As _
                    New AccessControl.FileSystemAccessRule(Account, Rights, _
                    AccessControl.InheritanceFlags.ObjectInherit, _
                    AccessControl.PropagationFlags.None, ControlType)

                dSecurity.AddAccessRule(FileSystemAccessRule)

                ' Set the new access settings.
                dInfo.SetAccessControl(dSecurity)

            Catch ex As Exception
                MsgBox("AddDirectorySecurity: " & ex.Message)
            End Try

        End Sub

        Function File(Name As String) As File
            ' The name is appended to FileDir without any check that the file exists.
            Return New File(FileDir & Name)
        End Function

        ''' <summary>
        ''' The dialog opens at this folder and returns the chosen path, or Nothing on cancel; this
        ''' Dir itself is left unchanged.
        ''' </summary>
        Function ChooseDirName(Description As String, Optional CanCreateFolder As Boolean = True) As String

            Dim FBD As New FolderBrowserDialog

            FBD.Description = Description
            FBD.SelectedPath = LongName
            FBD.ShowNewFolderButton = CanCreateFolder
            If FBD.ShowDialog() = DialogResult.OK Then
                ChooseDirName = FBD.SelectedPath
            Else
                Return Nothing
            End If

        End Function

        ReadOnly Property IsReadOnly As Boolean
            Get
                If Exists Then
                    ' The ReadOnly flag of FileAttributes has the value 1, so an odd attribute
                    ' value means read-only. A missing folder asks its parents until one exists,
                    ' and gives False when none is left.
                    Return DirectoryInfo.Attributes Mod 2 = 1
                ElseIf Parent IsNot Nothing Then
                    Return Parent.IsReadOnly
                Else
                    Return False
                End If
            End Get
        End Property

#End Region

#Region "Create, Copy, Move,.. "

        Public Function Create() As Boolean
            Return Create(IsDoMsg:=False)
        End Function

        Public Function Create(IsDoMsg As Boolean) As Boolean
            Try
                ' DirectoryInfo.Create also creates missing parent folders and succeeds when the
                ' folder already exists.
                DirectoryInfo.Create()
                Return True
            Catch ex As Exception
                LastErr = ex.Message
            End Try
            ' This line is reached only after a failure, so the function then returns the default
            ' False.
            If IsDoMsg Then DoNotCreatableMessage()
        End Function

        Sub DoNotExistsMessage()
            [Do].Msg([To].Language("Das Verzeichnis existiert nicht",
                            "La cartella non esiste",
                            "The folder does not exist"), LongName)
        End Sub

        Sub DoNotCreatableMessage()
            Dim Cmt As String = LongName
            ' The caught message is added after a blank line; because LastErr is never cleared, it
            ' may come from an earlier failure.
            If LastErr > "" Then Cmt &= vbCrLf & vbCrLf & LastErr
            [Do].Msg([To].Language("Das Verzeichnis kann nicht erstellt werden",
                            "Impossibile creare la cartella",
                            "Unable to create the folder"), Cmt)
        End Sub

        ''' <summary>
        ''' Copies a directory to another location, if property is set to True,
        ''' then the read-only attribute will be removed if possible when copied.
        ''' </summary> 
        Public Function Copy(NewPath As String) As Boolean
            ' Copies into NewPath under this folder's own Name and removes read-only flags on the
            ' copies.
            Copy = Copy(NewPath, Name, True)
        End Function

        ''' <summary>
        ''' Copies a directory to another location and optionally renaming it. If property
        ''' is set to True, the read-only will be removed if possible when copied.
        ''' </summary>
        Public Function Copy(NewPath As String, NewName As String, RemoveReadOnlyAttr As Boolean) As Boolean

            ' Creates NewPath\NewName, copies the top-level files, then recurses into each sub
            ' folder. The first failed file or sub folder ends the copy with False and leaves the
            ' partial copy in place. Exceptions are stored in LastErr.
            Try
                Dim TargetDir As New Dir(NewPath)
                ' LongName is reassigned after construction, so TargetDir names the new folder
                ' beneath NewPath.
                TargetDir.LongName = TargetDir.FileDir & NewName
                If TargetDir.Create Then
                    Dim Files As Files
                    Dim SubDirs As Dirs
                    Files = Me.Files
                    For Each file As File In Me.Files
                        ' Create succeeds on an existing folder, so files are copied into whatever
                        ' the target already holds.
                        If Not file.Copy(TargetDir.FileDir & file.Name).Done = True Then
                            Exit Function
                        Else
                            If RemoveReadOnlyAttr Then
                                Try
                                    With New File(TargetDir.FileDir & file.Name)
                                        .IsReadOnly = False
                                    End With
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Next
                    SubDirs = Me.Dirs
                    For Each SubDir As Dir In Me.Dirs
                        ' Sub folders go through the one-argument overload, which always passes
                        ' True for read-only removal, whatever this call was given.
                        If Not SubDir.Copy(TargetDir.FileDir) Then Exit Function
                    Next

                    Return True
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try

        End Function

        ''' <summary>
        ''' Deletes all files of the DirectroyInfo
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function DeleteAllFiles() As Boolean
            ' Read-only flags are cleared first so that Kill can remove those files. Errors
            ' clearing a single flag are ignored, and a missing folder still returns True.
            Try
                If Exists Then
                    For Each File As File In Files
                        Try
                            File.IsReadOnly = False
                        Catch ex As Exception
                        End Try
                    Next
                    ' Kill raises an error when nothing matches, so it is called only when a file
                    ' was listed.
                    If Files.Count > 0 Then Kill(FileDir & "*.*")
                    For Each d As Dir In Dirs
                        d.Delete()
                    Next
                End If
                Return True
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Deletes dir and all sub dirs and all files
        ''' </summary>
        Sub Delete()
            If Exists Then
                DeleteAllFiles()
                ' Erased all files in dir... now remove dir
                Try
                    ' The recursive delete removes whatever DeleteAllFiles left behind; a failure
                    ' only sets LastErr.
                    DirectoryInfo.Delete(True)
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            End If
        End Sub

        Sub Delete(FilePattern As String)

            ' Only files matching the pattern are deleted, and the folder itself stays.
            For Each File As File In Files(FilePattern)
                File.Delete()
            Next

        End Sub

        ''' <summary>
        ''' Collects the files of this folder whose File.Verify against the file of the same name in
        ''' Dir fails. The array grows by one per mismatch and is Nothing, not empty, when every
        ''' file passes or the folder is empty.
        ''' </summary>
        Function VerifyFiles(Dir As Dir) As File()

            Dim mFiles() As File = Nothing

            If Not IsEmpty Then
                Dim SL As Int32
                For Each File As File In Me.Files
                    If Not File.Verify(Dir.File(File.Name)) Then
                        ReDim Preserve mFiles(SL)
                        mFiles(SL) = File
                        SL += 1
                    End If
                Next
            End If

            Return mFiles

        End Function

        Function SyncDir(TartgetDir As Dir) As Boolean
            ' But dir must exists when you synchronize, if there is nothing to sync,
            ' return False
            If Not IsEmpty Then

                ' Create target dir or return True (suceeded) if dir already exists
                If TartgetDir.Create Then
                    ' Only files directly in this folder are compared; sub folders are not
                    ' synchronized.
                    For Each File As File In Me.Files
                        With TartgetDir
                            If Not File.Verify(TartgetDir.File(File.Name)) Then
                                Dim Res As File.Result = File.Copy(TartgetDir)
                                If Res.Done Then
                                    ' The new copy receives the source's LastTime.
                                    Res.File.LastTime = File.LastTime
                                Else
                                    ' The first failed copy stops the sync, and files copied
                                    ' before it stay in the target.
                                    Return False
                                End If
                            End If
                        End With
                    Next
                Else
                    ' A target folder that cannot be created is a failed sync.
                    Return False
                End If

            Else
                Return False
            End If

            Return True

        End Function

        Sub ShowProperties()
            Dim DirFilePropertiesDialog As New DirFilePropertiesDialog(LongName)
            Call DirFilePropertiesDialog.ShowDirFilePropertiesDialog()
        End Sub

#End Region

#End Region

#Region "TreeItem, Icon"

        Private mTreeItem As DirTreeItem

        Public ReadOnly Property TreeItem As Build.ITreeItem
            Get
                ' Created on first access and reused for as long as this Dir lives.
                If mTreeItem Is Nothing Then
                    mTreeItem = New DirTreeItem(Me)
                End If
                Return mTreeItem
            End Get
        End Property

        ''' <summary>
        ''' A 16x16 folder picture; the shell's own folder icon is not at hand here.
        ''' </summary>
        Public ReadOnly Property IconImage As Drawing.Image
            Get
                Dim Bmp As New Drawing.Bitmap(16, 16)
                Using G As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp)
                    G.FillRectangle(Drawing.Brushes.Goldenrod, 1, 2, 6, 3)
                    G.FillRectangle(Drawing.Brushes.Gold, 1, 4, 14, 10)
                    G.DrawRectangle(Drawing.Pens.DarkGoldenrod, 1, 4, 14, 10)
                End Using
                ' A new bitmap is drawn on each access, and the caller owns it and must dispose
                ' it.
                Return Bmp
            End Get
        End Property

#End Region

#Region "Watcher"

        ''' <summary>
        ''' Raised for every file or folder created, changed, deleted or renamed directly in this
        ''' folder while WatcherEnabled is True. It comes on a thread of the watcher.
        ''' </summary>
        Public Event DirectoryChanged(sender As Object, e As DirectoryChangeEventArgs)

        ''' <summary>
        ''' Created on the first enable for the LongName current at that time; disabling keeps the
        ''' instance. It reports only direct children, because sub folders are not included.
        ''' </summary>
        Private WithEvents Watcher As io.FileSystemWatcher

        Public Property WatcherEnabled As Boolean
            Get
                Return Watcher IsNot Nothing AndAlso Watcher.EnableRaisingEvents
            End Get
            Set(value As Boolean)
                ' FileSystemWatcher throws when the folder does not exist, so WatcherEnabled can
                ' only be turned on for an existing folder.
                If value AndAlso Watcher Is Nothing Then Watcher = New io.FileSystemWatcher(LongName)
                If Watcher IsNot Nothing Then Watcher.EnableRaisingEvents = value
            End Set
        End Property

        Private Sub Watcher_Changed(sender As Object, e As io.FileSystemEventArgs) Handles Watcher.Changed, Watcher.Created, Watcher.Deleted, Watcher.Renamed
            ' After a delete the path is gone, so a deleted folder is reported with IsDirectory
            ' False, like a file.
            Dim IsDirectory As Boolean = io.Directory.Exists(e.FullPath)
            Dim OldDir As Dir = Nothing, OldFile As File = Nothing
            If TypeOf e Is io.RenamedEventArgs Then
                Dim OldFullPath As String = CType(e, io.RenamedEventArgs).OldFullPath
                ' The old path takes its kind from the new path, because the old one no longer
                ' exists.
                If IsDirectory Then OldDir = New Dir(OldFullPath) Else OldFile = New File(OldFullPath)
            End If
            RaiseEvent DirectoryChanged(Me, New DirectoryChangeEventArgs(LongName, e.Name, IsDirectory, e.ChangeType, OldDir, OldFile))
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' A list of folders.
    ''' </summary>
    Public Class Dirs
        Inherits List(Of Dir)
    End Class
End Namespace
