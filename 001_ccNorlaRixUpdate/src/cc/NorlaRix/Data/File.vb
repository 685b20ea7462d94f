' Wraps one file path, inherited as LongName, with operations to read, write, append, copy, move,
' rename, delete, launch and pick files through dialogs. Each file-system query goes through the
' FileInfo property, which builds a fresh FileInfo every call, so the only state kept is LongName
' and LastErr. Most members catch their exceptions, store the message in LastErr, and return
' Nothing, False, 0 or an empty Result instead of throwing. Copy, Move and Delete clear the
' read-only attribute before acting, and Move checks its outcome with Verify by comparing length
' and write time captured before the move.
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security

Namespace cc.NorlaRix.Data
    Public Class File
        Inherits FileId

        ''' <summary>
        ''' Holds the message of the most recent exception caught by a member. It is never cleared
        ''' on success, so a stale message can remain after a later call succeeds.
        ''' </summary>
        Public LastErr As String

        Public Sub New(FileName As String)
            MyBase.New(FileName)
        End Sub
        Public Sub New(FileId As FileId)
            MyBase.New(FileId.LongName)
        End Sub

#Region "Add, Length,Binary..."
        Public Property Binary As Byte()
            Get
                Try
                    ' Opening with FileMode.Open throws for a missing file, so the catch below
                    ' returns Nothing rather than an empty array.
                    Dim FileStream As New FileStream(LongName, FileMode.Open, FileAccess.Read)
                    Dim BinaryReader As New BinaryReader(FileStream)
                    ' Length is an Integer and returns 0 when it cannot read the size, in which
                    ' case this returns an empty array.
                    Dim Bytes As Byte() = BinaryReader.ReadBytes(Length)
                    BinaryReader.Close()
                    FileStream.Close()
                    Return Bytes
                Catch ex As Exception
                    LastErr = ex.Message
                    Return Nothing
                End Try
            End Get
            Set(value As Byte())
                Try
                    ' FileMode.Create truncates an existing file, so the new bytes replace the old
                    ' content entirely.
                    Dim FileStream As New FileStream(LongName, FileMode.Create, FileAccess.Write)
                    Dim BinaryWriter As New BinaryWriter(FileStream)
                    BinaryWriter.Write(value)
                    BinaryWriter.Flush()
                    BinaryWriter.Close()
                    FileStream.Close()
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Returns record number RecordNum, counted from zero, of fixed size RecordLen. The last
        ''' record may be shorter. Example: RecordLen 100, RecordNum 2 and a 250-byte file give
        ''' Start 200 and Finish 300, which yields the final 50 bytes.
        ''' </summary>
        Public ReadOnly Property Binary(RecordLen As Integer, RecordNum As Integer) As Byte()
            Get
                Try
                    Dim FileStream As New FileStream(LongName, FileMode.Open, FileAccess.Read)
                    Dim BinaryReader As New BinaryReader(FileStream)
                    Try
                        Dim Bytes As Byte()
                        Dim Start As Long = RecordLen * RecordNum
                        Dim Finish As Long = Start + RecordLen
                        Dim FileLength As Long = FileStream.Length
                        ' A record that begins past the end, or any read from an empty file,
                        ' returns Nothing.
                        If FileLength < Start Or FileLength = 0 Then
                            FileStream.Close()
                            BinaryReader.Close()
                            Return Nothing
                        End If
                        ' Reads and discards the first Start bytes to move the stream to the
                        ' record. It is skipped for record 0, and when the file ends exactly at
                        ' Start the check below returns Nothing anyway.
                        If FileLength > Start And Start > 0 Then
                            ReDim Bytes(CInt(Start - 1))
                            BinaryReader.Read(Bytes, 0, CInt(Start))
                        End If
                        ' Shortens a trailing partial record. A 200-byte file asked for record 2
                        ' of size 100 gives RecordLen 0 and returns Nothing.
                        If FileLength < Finish Then
                            RecordLen = CInt(FileLength - Start)
                            If RecordLen = 0 Then
                                FileStream.Close()
                                BinaryReader.Close()
                                Return Nothing
                            End If
                        End If
                        ReDim Bytes(RecordLen - 1)
                        BinaryReader.Read(Bytes, 0, RecordLen)
                        BinaryReader.Close()
                        FileStream.Close()
                        Return Bytes
                    Catch ex As Exception
                        BinaryReader.Close()
                        FileStream.Close()
                    End Try
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
        End Property
        Public Sub Add(Content As String)
            Dim FileNumber As Integer
            Try
                FileNumber = FreeFile()
                ' Binary mode with the legacy file functions opens or creates the file without
                ' truncating it.
                FileOpen(FileNumber, LongName, OpenMode.Binary)
                ' Record positions in FilePut are 1-based, so LOF + 1 is the byte right after the
                ' current end, which appends the string.
                FilePut(FileNumber, Content, LOF(FileNumber) + 1)
                FileClose(FileNumber)
            Catch ex As Exception
                LastErr = ex.Message
                Try
                    FileClose(FileNumber)
                Catch : End Try
            End Try
        End Sub
        Public Sub Add(Binary As Byte())
            Try
                ' FileMode.Append creates the file if it is missing and writes after any existing
                ' bytes.
                Dim FileStream As New FileStream(LongName, FileMode.Append, FileAccess.Write)
                Dim BinaryWriter As New BinaryWriter(FileStream)
                BinaryWriter.Write(Binary)
                BinaryWriter.Flush()
                BinaryWriter.Close()
                FileStream.Close()
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Sub
        Public ReadOnly Property Length As Integer
            Get
                Try
                    Dim FileInfo = Me.FileInfo
                    ' Returns 0 for a missing file. A size above Integer range fails conversion,
                    ' is swallowed by the catch, and also yields 0.
                    If Not FileInfo.Exists Then Return Nothing
                    Return FileInfo.Length
                Catch ex As Exception : End Try
            End Get
        End Property
        Public Property Content As String
            Get
                Dim FileNumber As Integer
                Try
                    If Not IsEmpty Then
                        ' The buffer is filled with Length spaces because FileGet reads as many
                        ' characters as the string already holds.
                        Dim Buffer As String = Space(Length)
                        FileNumber = FreeFile()
                        FileOpen(FileNumber, LongName, OpenMode.Binary)
                        FileGet(FileNumber, Buffer)
                        FileClose(FileNumber)
                        Return Buffer
                    Else : Return ""
                    End If
                Catch ex As Exception
                    LastErr = ex.Message
                    Try
                        FileClose(FileNumber)
                    Catch : End Try
                    Return Nothing
                End Try
            End Get
            Set(value As String)
                ' The file is deleted first because Binary mode does not truncate. Without this, a
                ' shorter value would leave old bytes after the new text.
                Delete()
                Dim FileNumber As Integer
                Try
                    FileNumber = FreeFile()
                    FileOpen(FileNumber, LongName, OpenMode.Binary)
                    FilePut(FileNumber, value)
                    FileClose(FileNumber)
                Catch ex As Exception
                    LastErr = ex.Message
                    Try
                        FileClose(FileNumber)
                    Catch : End Try
                End Try
            End Set
        End Property
        ''' <summary>
        ''' The values are passed straight to the shortcut's WindowStyle.
        ''' </summary>
        Public Enum ShortCutWindowStyles
            Normal = 1
            Maximized = 3
            Minimized = 7
        End Enum
        Public Function CreateShortCut(ShortCutFile As File, Description As String) As Boolean
            ' Uses this file's own directory as the working directory, with normal window style
            ' and no arguments.
            Return CreateShortCut(ShortCutFile, Description, Dir.LongName, ShortCutWindowStyles.Normal, Nothing)
        End Function
        Public Function CreateShortCut(ShortCutFile As File, Description As String, WorkingDir As String, WindowStyle As ShortCutWindowStyles, Arguments As String) As Boolean
            Try
                Dim ShellLink As Object
                ' Late-bound COM call to the Windows Script Host shell, which creates or
                ' overwrites the .lnk at ShortCutFile pointing to this file. A failure leaves
                ' LastErr set and returns False.
                With CreateObject("WScript.Shell")
                    ShellLink = .CreateShortcut(ShortCutFile.LongName)
                End With
                With ShellLink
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
        Public ReadOnly Property Image As Image
            Get
                Try
                    ' Image.FromFile keeps the file open until the returned image is disposed, so
                    ' callers must dispose it before writing, moving or deleting the file.
                    Return System.Drawing.Image.FromFile(LongName)
                Catch ex As Exception
                    LastErr = ex.Message
                    Return Nothing
                End Try
            End Get
        End Property

        Public Shared Function TempFile() As File
            ' The name comes from a new GUID with a .tmp extension inside the application's temp
            ' directory, so repeated calls give distinct paths.
            Return Application.Directories.TempDir.File(System.Guid.NewGuid.ToString + ".tmp")
        End Function

#End Region

#Region "Exists, Verify..."
        Public ReadOnly Property Exists As Boolean
            Get
                Return FileInfo.Exists
            End Get
        End Property
        ''' <summary>
        ''' Compares this file with an expected length and time, allowing the times to differ by
        ''' under two seconds in either direction. Example: 10:00:00 against 10:00:01.5 matches, but
        ''' against 10:00:02 it does not. A missing file gives False.
        ''' </summary>
        Public Function Verify(Length As Integer, FileDate As DateTime) As Boolean
            If Not Exists Then Return Nothing
            Dim LastTime = Me.LastTime
            ' LastTime returns DateTime.MinValue when it cannot read the time, and then only the
            ' lengths are compared.
            If LastTime.Equals(DateTime.MinValue) Then
                Return Me.Length = Length
            Else
                If Me.Length = Length Then
                    If LastTime.Equals(FileDate) Then Return True
                    If LastTime < FileDate AndAlso LastTime.AddSeconds(2) > FileDate Then
                        Return True
                    ElseIf FileDate < LastTime AndAlso FileDate.AddSeconds(2) > LastTime Then
                        Return True
                    Else : End If
                Else : End If
            End If
        End Function
        Public Function Verify(File As File) As Boolean
            Return Verify(File.Length, File.LastTime)
        End Function
        Public Overrides Function ToString() As String
            Dim Content As String = MyBase.ToString()
            Content &= "Exists:  " + Exists.ToString() + vbCrLf
            Content &= "Length:  " + LengthKB + vbCrLf
            Content &= "LastTime:  " + LastTime.ToShortDateString & "  " & LastTime.ToShortTimeString + vbCrLf
            Content &= "IsEmpty:  " + IsEmpty.ToString + vbCrLf
            Return Content
        End Function
        ''' <summary>
        ''' Default indexed property that treats two files as the same when both exist, share a file
        ''' name, have directories with equal creation times, and have equal file creation times.
        ''' Any failed check gives False.
        ''' </summary>
        Default Public Overloads ReadOnly Property Equals(File As File) As Boolean
            Get
                Dim FileInfo = Me.FileInfo
                If Not FileInfo.Exists Then Return Nothing
                Dim FileInfo1 As New FileInfo(File.LongName)
                If Not FileInfo1.Exists Then Return Nothing
                If Not FileInfo.Name = FileInfo1.Name Then Return Nothing
                If Not (FileInfo1.Directory.CreationTime.Ticks = FileInfo.Directory.CreationTime.Ticks) Then Return Nothing
                Return Me.FileInfo.CreationTime.Ticks = File.FileInfo.CreationTime.Ticks
            End Get
        End Property
#End Region

#Region "LenthKB, LastTime, ISEmpty, IsReadOnly, SizeText, FileInfo, Dir..."
        Public ReadOnly Property LengthKB As String
            Get
                Try
                    Dim FileInfo = Me.FileInfo
                    ' Uses the same two-decimal KB format as SizeText for sizes of 1024 bytes or
                    ' more, and gives Nothing for a missing file.
                    If FileInfo.Exists Then Return Format(FileInfo.Length / 1024, "#,0.00 KB")
                Catch ex As Exception : End Try
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property SizeText As String
            Get
                Try
                    Dim FileInfo = Me.FileInfo
                    ' CInt throws for files above Integer range. The catch swallows that, and the
                    ' property returns an empty string.
                    If FileInfo.Exists Then Return File.SizeText(CInt(FileInfo.Length))
                Catch ex As Exception : End Try
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Picks the largest unit below which the length falls. Example: 1536 is under 1048576, so
        ''' it is shown as 1536 / 1024 = 1.50 KB. Because the parameter is an Integer, the GB case
        ''' only covers lengths up to about 2 GB.
        ''' </summary>
        Public Shared ReadOnly Property SizeText(FileLength As Integer) As String
            Get
                Select Case FileLength
                    Case Is < 1024
                        Return Format(FileLength, "#,0 Bytes")
                    Case Is < 1048576
                        Return Format(FileLength / 1024, "#,0.00 KB")
                    Case Is < 1073741824
                        Return Format(FileLength / 1048576, "#,0.00 MB")
                    Case Else
                        Return Format(FileLength / 1073741824, "#,0.00 GB")
                End Select
            End Get
        End Property
        Public Property LastTime As DateTime
            Get
                Try
                    Dim FileInfo = Me.FileInfo
                    If FileInfo.Exists Then
                        ' On Windows the local LastWriteTime is used. Elsewhere the legacy
                        ' FileDateTime function is used instead.
                        If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
                            Return FileInfo.LastWriteTime
                        Else
                            'Don't use UTC time (linux)
                            Return FileDateTime(FileInfo.FullName)
                        End If
                    End If
                Catch ex As Exception : End Try

                ' Nothing here becomes DateTime.MinValue, which Verify treats as an unknown time.
                Return Nothing
            End Get
            Set(value As DateTime)
                Dim FileInfo = Me.FileInfo
                If Not FileInfo.Exists Then Exit Property
                ' The time is only written for an existing file; otherwise nothing happens.
                Try
                    FileInfo.LastWriteTime = value
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
            End Set
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                ' A missing file, or a failure reading its length, is reported as empty.
                If Not Exists Then Return True
                Try
                    Dim FileInfo = Me.FileInfo
                    Return FileInfo.Length = 0
                Catch ex As Exception
                    LastErr = ex.Message
                    Return True
                End Try
            End Get
        End Property
        Public Property IsReadOnly As Boolean
            Get
                ' The ReadOnly attribute has the value 1, so the remainder modulo 2 isolates that
                ' bit of the attribute flags.
                Return CInt(System.IO.FileAttributes.ReadOnly) = CInt(FileInfo.Attributes) Mod 2
            End Get
            Set(bIsReadOnly As Boolean)
                Try
                    If bIsReadOnly Then
                        ' The flag value is added or subtracted only when the current state
                        ' differs. Otherwise arithmetic on the attributes would change other bits
                        ' instead of toggling this one.
                        If Not IsReadOnly Then
                            With FileInfo
                                Dim FileAttributes As FileAttributes = CInt(.Attributes) + CInt(System.IO.FileAttributes.ReadOnly)
                                .Attributes = FileAttributes
                            End With
                        End If
                    Else
                        If IsReadOnly Then
                            With FileInfo
                                Dim FileAttributes As FileAttributes = CInt(.Attributes) - CInt(System.IO.FileAttributes.ReadOnly)
                                .Attributes = FileAttributes
                            End With
                        End If
                    End If
                Catch ex As Exception
                    LastErr = ex.Message
                End Try


            End Set
        End Property
        Public Function OpenFile() As File
            Return OpenFile("")
        End Function
        Public Function OpenFile(Filter As String, Optional AddExtension As Boolean = True) As File
            Try
                Dim OpenFileDialog As New OpenFileDialog()
                With OpenFileDialog
                    .AddExtension = AddExtension
                    .CheckFileExists = True
                    .CheckPathExists = True
                    ' The dialog starts from this file's extension, name and folder.
                    .DefaultExt = Ext
                    .DereferenceLinks = True
                    .FileName = Name
                    .InitialDirectory = Path
                    Try
                        .Filter = Filter
                    Catch ex As Exception
                        LastErr = ex.Message
                    End Try
                End With
                Dim SaveCurrentDir = System.Environment.CurrentDirectory
                Dim DialogResult As DialogResult = OpenFileDialog.ShowDialog()
                If DialogResult = DialogResult.OK Then
                    ' On OK this object is repointed at the chosen file and returned. On cancel
                    ' the function returns Nothing and LongName is unchanged.
                    LongName = OpenFileDialog.FileName
                    ' The previously saved current directory is restored here, in case the dialog
                    ' changed it.
                    System.Environment.CurrentDirectory = SaveCurrentDir
                    Return Me
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
        Public Shared Function OpenFile(Dir As Dir, Name As String, Extention As String, Filter As String) As File
            Try
                Dim dlg As New OpenFileDialog()
                With dlg
                    ' The extension is only appended automatically when a non-empty extension is
                    ' given.
                    .AddExtension = Extention > ""
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .DefaultExt = Extention
                    .DereferenceLinks = True
                    .FileName = Name
                    If Not IsNothing(Dir) Then
                        .InitialDirectory = Dir.LongName
                    End If
                    Try
                        .Filter = Filter
                    Catch ex As Exception
                    End Try
                End With
                Dim sSaveCurrentDir = System.Environment.CurrentDirectory
                Dim result As DialogResult = dlg.ShowDialog()
                If (result = DialogResult.OK) Then
                    ' Returns a new File for the chosen path, or Nothing on cancel or any
                    ' exception.
                    Dim NewFile As New File(dlg.FileName)
                    System.Environment.CurrentDirectory = sSaveCurrentDir
                    Return NewFile
                End If
            Catch e As Exception
            End Try
        End Function
#End Region

#Region "SaveAs, Copy, Move, Rename, Delete, Run"
        ''' <summary>
        ''' Return type of Copy, Move, Rename and SaveAs. Done tells whether the target exists
        ''' afterwards, and File is the target. A default value has Done False and File Nothing.
        ''' </summary>
        Public Structure Result
            Public Done As Boolean
            Public File As File
        End Structure
        Public Function SaveAs() As Result
            Return SaveAs(Me, "")
        End Function
        Public Function SaveAs(Title As String) As Result
            Return SaveAs(Me, Title)
        End Function
        Public Function SaveAs(Dir As Dir) As Result
            ' Suggests a file with this file's name inside the given directory.
            Return SaveAs(Dir.File(Name), "")
        End Function
        Public Function SaveAs(NewFile As File, Title As String) As Result
            Dim SaveFileDialog As New SaveFileDialog()
            With SaveFileDialog
                .AddExtension = True
                .CheckPathExists = True
                .DefaultExt = NewFile.Ext
                .FileName = NewFile.LongName
                ' Builds a one-entry filter from the suggested file's name and extension, or a
                ' match-all filter when there is no extension.
                If NewFile.Ext > "" Then
                    .Filter = (NewFile.Name + " (" + NewFile.Ext + ")|*." + NewFile.Ext)
                Else
                    .Filter = (NewFile.Name + "|*.*")
                End If
                .InitialDirectory = NewFile.Dir.FileDir
                .OverwritePrompt = True
                .ValidateNames = True
                .Title = Title
            End With
            Dim Dialog As DialogResult = SaveFileDialog.ShowDialog()
            If Dialog = DialogResult.OK Then
                Dim File = New File(SaveFileDialog.FileName)
                ' Copy with a single argument overwrites an existing target. The dialog's
                ' OverwritePrompt asks the user to confirm that first.
                Return Copy(SaveFileDialog.FileName)
            Else : Return Nothing
            End If
        End Function
        Public Function Copy(NewName As String) As Result
            Return Copy(NewName, False)
        End Function
        Public Function Copy(Dir As Dir) As Result
            Return Copy(Dir.FileDir & Name, False)
        End Function
        ''' <summary>
        ''' Copies only when this file exists and the target's directory can be created.
        ''' NotOverWrite True makes CopyTo throw on an existing target, which leaves LastErr set and
        ''' returns an empty Result.
        ''' </summary>
        Public Function Copy(NewName As String, NotOverWrite As Boolean) As Result
            Try
                If Exists Then
                    Dim NewFile = New File(NewName)
                    Dim Dir = NewFile.Dir
                    If Dir.Create Then
                        Try
                            ' Read-only is cleared on both files so that overwriting the target
                            ' does not fail. The source also stays writable after the copy.
                            IsReadOnly = False
                        Catch : End Try
                        Try
                            NewFile.IsReadOnly = False
                        Catch : End Try

                        Dim FileInfo = Me.FileInfo.CopyTo(NewName, Not NotOverWrite)
                        If Not FileInfo Is Nothing Then
                            Dim Result As Result
                            Result.Done = FileInfo.Exists
                            Result.File = NewFile
                            Return Result
                        End If
                    End If
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
        ''' <summary>
        ''' Moves the file and checks the result. Unlike Rename, it does not change this object's
        ''' LongName.
        ''' </summary>
        Public Function Move(NewLongName As String) As Result
            Move = Nothing
            Try
                If Exists Then
                    Dim NewFile = New File(NewLongName)
                    Dim Dir = NewFile.Dir
                    If Dir.Create Then
                        Try
                            NewFile.IsReadOnly = False
                        Catch : End Try
                        ' An existing different target is deleted first, because MoveTo does not
                        ' overwrite. The case-insensitive full-path comparison keeps a move onto
                        ' the same path, such as a case-only change, from deleting the source
                        ' itself.
                        If NewFile.Exists AndAlso Not String.Equals(NewFile.FileInfo.FullName, Me.FileInfo.FullName, StringComparison.OrdinalIgnoreCase) Then
                            NewFile.Delete()
                        End If
                        ' Length and time are captured before the move so Verify can confirm the
                        ' target matches the original within the two-second tolerance.
                        Dim OldLength = Me.Length
                        Dim OldTime = Me.LastTime
                        Me.FileInfo.MoveTo(NewLongName)
                        Dim Result As Result
                        Result.Done = (NewFile.Exists AndAlso NewFile.Verify(OldLength, OldTime))
                        If Result.Done Then Result.File = NewFile
                        Return Result
                    End If
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
        Public Function Move(Dir As Dir) As Result
            If Not IsNothing(Dir) Then
                ' A missing or absent directory gives an empty Result without attempting the move.
                If Dir.Exists Then Return Move(Dir.FileDir & Name)
            End If
            Return Nothing
        End Function
        Public Function Rename(NewName As String) As Result
            Dim FileId As New FileId(NewName)
            ' A name with a path moves the file there. A bare name keeps the file in its current
            ' directory. LongName is updated to the target in either case, even when the move
            ' fails.
            If FileId.HasPath Then
                Rename = Move(NewName)
                LongName = NewName
            Else
                Rename = Move(Dir.FileDir & NewName)
                LongName = Dir.FileDir & NewName
            End If
        End Function
        Public Function Delete() As Boolean
            Try
                If Exists Then
                    Try
                        ' Read-only is cleared first because FileInfo.Delete fails on read-only
                        ' files.
                        IsReadOnly = False
                    Catch : End Try
                    Me.FileInfo.Delete()
                End If
                ' Success is judged by checking existence again, and a file that was already
                ' missing also returns True. An exception returns False.
                Return Not Exists
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
        Public Function Run() As Process
            Return Run(Nothing, Nothing)
        End Function
        Public Function Run(UserName As String, Password As SecureString, Domain As String) As Process
            Return Run(Nothing, Nothing, UserName, Password, Domain)
        End Function
        Public Function Run(Args As String()) As Process
            Return Run(Args, Nothing)
        End Function
        Public Function Run(WorkingDir As Dir) As Process
            Return Run(Nothing, WorkingDir)
        End Function

        Public Function Run(Args As String(), WorkingDir As Dir) As Process
            Return Run(Args, WorkingDir, Nothing, Nothing, Nothing)
        End Function
        Public Function Run(Args As String(), WorkingDir As Dir, UserName As String, Password As SecureString, Domain As String) As Process
            Try
                If Exists Then
                    Dim Args0 As String = Nothing
                    If Not Args Is Nothing Then
                        ' Each item is padded with spaces and the result trimmed, so items are
                        ' joined by two spaces, for example "a b" becomes "a  b". Items are not
                        ' quoted, so an item containing a space reaches the program as several
                        ' arguments.
                        For Each Item As String In Args
                            Args0 &= " " & Item & " "
                        Next
                        Args0 = Args0.Trim
                    End If

                    Dim ProcessStartInfo As Diagnostics.ProcessStartInfo = _
                              New Diagnostics.ProcessStartInfo(LongName, Args0)

                    ' A working directory that does not exist is ignored, leaving the process
                    ' default.
                    If Not WorkingDir Is Nothing Then
                        If WorkingDir.Exists Then
                            ProcessStartInfo.WorkingDirectory = WorkingDir.LongName
                        End If
                    End If
                    If UserName > "" Then
                        ProcessStartInfo.UserName = UserName
                        ProcessStartInfo.Password = Password
                        ProcessStartInfo.Domain = Domain
                        ' ProcessStartInfo requires UseShellExecute False when starting a process
                        ' under other credentials.
                        ProcessStartInfo.UseShellExecute = False
                    End If
                    ' Returns the started process, or Nothing when the file is missing or the
                    ' start throws.
                    Return Process.Start(ProcessStartInfo)
                End If
            Catch ex As Exception
                LastErr = ex.Message
            End Try
        End Function
#End Region

        Public ReadOnly Property FileInfo As FileInfo
            Get
                Try
                    ' The path is resolved against the current directory on every call, so a
                    ' relative LongName can point elsewhere after the current directory changes.
                    ' An invalid path gives Nothing.
                    Return New FileInfo(IO.Path.GetFullPath(LongName))
                Catch ex As Exception
                    LastErr = ex.Message
                End Try
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Dir As Dir
            Get
                ' A bare file name with no path is taken to be in the current directory.
                If Path = "" Then Return Dir.CurDir
                Return New Dir(Me)
            End Get
        End Property

        Public Sub ShowProperties()
            Dim DirFilePropertiesDialog As New DirFilePropertiesDialog(LongName)
            DirFilePropertiesDialog.ShowDirFilePropertiesDialog(False)
        End Sub

    End Class
End Namespace
