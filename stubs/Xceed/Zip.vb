' Stand-in written for this code base: the Xceed.Zip types and members that 004_ccNorlaRix calls,
' not the vendor's library. The archive is listed and written with System.IO.Compression (ZipArchive
' in update mode); with a password, SharpZipLib writes it (ZipCrypto). Entries are read with
' SharpZipLib, which needs the password of an encrypted one, and their CRC is checked. Entries are named
' "dir/x" in the zip file and "\dir\x" (FullName) to the callers; each keeps its source file's time. Changes
' made between BeginUpdate and EndUpdate are kept in memory and written at the outermost EndUpdate; other
' changes at once.
Imports Xceed.Compression
Imports Xceed.FileSystem
Imports SZL = ICSharpCode.SharpZipLib.Zip

Namespace Xceed.Zip

    ''' <summary>The LicenseKey is only stored.</summary>
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class

    Public Class ZipEvents
        Public Event ItemProgression(ByVal sender As Object, ByVal e As ItemProgressionEventArgs)
        Public Event ItemException(ByVal sender As Object, ByVal e As ItemExceptionEventArgs)
        ''' <summary>Never raised: archives are not spanned over disks.</summary>
        Public Event DiskRequired(ByVal sender As Object, ByVal e As DiskRequiredEventArgs)

        Friend Sub OnItemProgression(ByVal e As ItemProgressionEventArgs)
            RaiseEvent ItemProgression(Me, e)
        End Sub

        Friend Sub OnItemException(ByVal e As ItemExceptionEventArgs)
            RaiseEvent ItemException(Me, e)
        End Sub
    End Class

    Public Enum DiskRequiredAction
        Fail
    End Enum

    Public Class DiskRequiredEventArgs : Inherits EventArgs
        Public Property Action As DiskRequiredAction
        Public Property CurrentItem As FileSystemItem
        Public Property UserData As Object
    End Class

    Public Class ZippedFolder : Inherits AbstractFolder
        Friend Archive As ZipArchive
        Private ReadOnly mFullName As String

        Friend Sub New(ByVal Archive As ZipArchive, ByVal FullName As String)
            Me.Archive = Archive
            mFullName = FullName
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return mFullName
            End Get
        End Property

        Public Overrides Function GetFolder(ByVal FolderName As String) As AbstractFolder
            Return New ZippedFolder(Archive, ZipArchive.Join(mFullName, FolderName))
        End Function

        Public Overrides Function GetFile(ByVal FileName As String) As AbstractFile
            Return New ZippedFile(Archive, ZipArchive.Join(mFullName, FileName))
        End Function

        ''' <summary>FullNames of the entries below this folder, relative to it ("a.txt", "sub\b.txt").</summary>
        Private Function Below() As IEnumerable(Of String)
            Dim Prefix As String = mFullName.TrimEnd("\"c) & "\"
            Return Archive.Entries.Keys.Select(Function(k) "\" & k.Replace("/"c, "\"c)).
                Where(Function(f) f.Length > Prefix.Length AndAlso f.StartsWith(Prefix, StringComparison.OrdinalIgnoreCase)).
                Select(Function(f) f.Substring(Prefix.Length))
        End Function

        Friend Overrides Function Files() As List(Of AbstractFile)
            Return Below().Where(Function(r) r.IndexOf("\"c) < 0).Select(Function(r) CType(GetFile(r), AbstractFile)).ToList
        End Function

        Friend Overrides Function Folders() As List(Of AbstractFolder)
            Return Below().Where(Function(r) r.IndexOf("\"c) > 0).Select(Function(r) r.Substring(0, r.IndexOf("\"c))).
                Distinct(StringComparer.OrdinalIgnoreCase).Select(Function(r) GetFolder(r)).ToList
        End Function

        Friend Overrides Function WriteFile(ByVal FileName As String, ByVal Source As AbstractFile, ByVal Replace As Boolean) As AbstractFile
            Dim Target As AbstractFile = GetFile(FileName)
            If Not Replace AndAlso Target.Exists Then Throw New IOException("The entry already exists: " & Target.FullName)
            Using Output As New MemoryStream
                Source.WriteTo(Output)
                Archive.Put(Target.FullName, Output.ToArray, Source.LastWriteTime)
            End Using
            Return Target
        End Function

        Public Function GetFiles(ByVal Recursive As Boolean) As AbstractFile()
            Return GetItems(Recursive).OfType(Of AbstractFile).ToArray
        End Function

        Public Function GetItems(ByVal Recursive As Boolean) As FileSystemItem()
            Dim Items As New List(Of FileSystemItem)
            For Each Folder As ZippedFolder In Folders()
                Items.Add(Folder)
                If Recursive Then Items.AddRange(Folder.GetItems(True))
            Next
            Items.AddRange(Files())
            Return Items.ToArray
        End Function
    End Class

    Public Class ZippedFile : Inherits AbstractFile
        Private ReadOnly Archive As ZipArchive
        Private mFullName As String

        Friend Sub New(ByVal Archive As ZipArchive, ByVal FullName As String)
            Me.Archive = Archive
            mFullName = FullName
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return mFullName
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return Archive.Entries.ContainsKey(ZipArchive.Key(mFullName))
            End Get
        End Property

        Public Overrides Property Name As String
            Get
                Return MyBase.Name
            End Get
            Set(ByVal value As String)
                Dim NewName As String = ZipArchive.Join(mFullName.Substring(0, mFullName.LastIndexOf("\"c) + 1), value)
                Using Content As New MemoryStream
                    WriteTo(Content)
                    Dim Time As Date = LastWriteTime
                    Archive.BeginUpdate()
                    Archive.Put(mFullName, Nothing)
                    Archive.Put(NewName, Content.ToArray, Time)
                    Archive.EndUpdate()
                End Using
                mFullName = NewName
            End Set
        End Property

        Public Overrides Sub Delete()
            If Not Exists Then Throw New FileNotFoundException("The archive has no entry " & mFullName)
            Archive.Put(mFullName, Nothing)
        End Sub

        Friend Overrides ReadOnly Property Size As Long
            Get
                Return Archive.Entries(ZipArchive.Key(mFullName))
            End Get
        End Property

        Friend Overrides Sub WriteTo(ByVal Output As Stream)
            Archive.Extract(mFullName, Output)
        End Sub

        Friend Overrides ReadOnly Property LastWriteTime As Date
            Get
                Return Archive.Time(mFullName)
            End Get
        End Property
    End Class

    Public Class ZipArchive : Inherits ZippedFolder
        Private ReadOnly mPath As String
        Private Updates As Integer
        ''' <summary>Entry name to new content; Nothing for a deleted entry.</summary>
        Private ReadOnly Pending As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Entry name to the time of its pending content (the source file's).</summary>
        Private ReadOnly PendingTimes As New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)
        Private Listed As Dictionary(Of String, Long)
        Private ListedTimes As Dictionary(Of String, Date)
        Private ListedStamp As String

        ''' <summary>Highest and Deflated are the only ones used; both are what is written.</summary>
        Public Property DefaultCompressionLevel As CompressionLevel = CompressionLevel.Highest
        Public Property DefaultCompressionMethod As CompressionMethod = CompressionMethod.Deflated
        Public Property DefaultEncryptionPassword As String
        Public Property DefaultDecryptionPassword As String
        ''' <summary>Only stored: archives are never spanned here.</summary>
        Public Property AllowSpanning As Boolean

        Public Sub New(ByVal ZipFile As AbstractFile)
            MyBase.New(Nothing, "\")
            If Not TypeOf ZipFile Is DiskFile Then Throw New NotSupportedException("Only a zip file on disk can be opened.")
            Archive = Me
            mPath = ZipFile.FullName
        End Sub

        Friend Shared Function Key(ByVal FullName As String) As String
            Return FullName.TrimStart("\"c).Replace("\"c, "/"c)
        End Function

        ''' <summary>A name starting with "\" (or a drive) is taken from the root, any other from Folder.</summary>
        Friend Shared Function Join(ByVal Folder As String, ByVal Name As String) As String
            Name = Name.Replace("/"c, "\"c)
            If Name.Length > 1 AndAlso Name(1) = ":"c Then Name = Name.Substring(2)
            If Name.StartsWith("\") Then Folder = ""
            Return "\" & String.Join("\", (Folder & "\" & Name).Split({"\"c}, StringSplitOptions.RemoveEmptyEntries))
        End Function

#Region "Update"
        Public Sub BeginUpdate()
            Updates += 1
        End Sub

        Public Sub BeginUpdate(ByVal Events As ZipEvents, ByVal UserData As Object)
            BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            If Updates > 0 Then Updates -= 1
            If Updates = 0 Then Commit()
        End Sub

        Public Sub EndUpdate(ByVal Events As ZipEvents, ByVal UserData As Object)
            Try
                EndUpdate()
            Catch ex As Exception
                If Events IsNot Nothing Then Events.OnItemException(New ItemExceptionEventArgs(Me, ex, UserData))
                Throw
            End Try
        End Sub

        Friend Sub Put(ByVal FullName As String, ByVal Content As Byte(), Optional ByVal Time As Date = Nothing)
            Pending(Key(FullName)) = Content
            PendingTimes(Key(FullName)) = If(Time = Nothing, Date.Now, Time)
            If Updates = 0 Then Commit()
        End Sub

        Private Sub Commit()
            If Pending.Count = 0 Then Return
            Try
                If String.IsNullOrEmpty(DefaultEncryptionPassword) Then
                    Using Stream As New FileStream(mPath, FileMode.OpenOrCreate), Zip As New System.IO.Compression.ZipArchive(Stream, System.IO.Compression.ZipArchiveMode.Update)
                        For Each Change In Pending
                            For Each Old In Zip.Entries.Where(Function(e) String.Equals(e.FullName, Change.Key, StringComparison.OrdinalIgnoreCase)).ToList
                                Old.Delete()
                            Next
                            If Change.Value IsNot Nothing Then
                                Dim Entry = Zip.CreateEntry(Change.Key, System.IO.Compression.CompressionLevel.Optimal)
                                Entry.LastWriteTime = PendingTimes(Change.Key)
                                Using Output As Stream = Entry.Open()
                                    Output.Write(Change.Value, 0, Change.Value.Length)
                                End Using
                            End If
                        Next
                    End Using
                Else
                    Dim Info As New FileInfo(mPath)
                    Using Zip As SZL.ZipFile = If(Info.Exists AndAlso Info.Length > 0, New SZL.ZipFile(mPath), SZL.ZipFile.Create(mPath))
                        Zip.Password = DefaultEncryptionPassword
                        Zip.BeginUpdate()
                        For Each Change In Pending
                            Dim Index As Integer = Zip.FindEntry(Change.Key, True)
                            If Index >= 0 Then Zip.Delete(Zip(Index))
                            If Change.Value IsNot Nothing Then
                                Dim Entry As SZL.ZipEntry = Zip.EntryFactory.MakeFileEntry(Change.Key, False)
                                Entry.CompressionMethod = SZL.CompressionMethod.Deflated
                                Entry.DateTime = PendingTimes(Change.Key)
                                Zip.Add(New BytesSource(Change.Value), Entry)
                            End If
                        Next
                        Zip.CommitUpdate()
                    End Using
                End If
            Finally
                Pending.Clear()
                PendingTimes.Clear()
                ListedStamp = Nothing
            End Try
        End Sub

        Private Class BytesSource : Implements SZL.IStaticDataSource
            Private ReadOnly Bytes As Byte()
            Sub New(ByVal Bytes As Byte())
                Me.Bytes = Bytes
            End Sub
            Public Function GetSource() As Stream Implements SZL.IStaticDataSource.GetSource
                Return New MemoryStream(Bytes, False)
            End Function
        End Class
#End Region

#Region "Read"
        ''' <summary>Entry names ("dir/x") and sizes, with the pending changes.</summary>
        Friend Function Entries() As Dictionary(Of String, Long)
            Dim Result As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
            For Each Entry In Listing()
                If Not Pending.ContainsKey(Entry.Key) Then Result(Entry.Key) = Entry.Value
            Next
            For Each Change In Pending
                If Change.Value IsNot Nothing Then Result(Change.Key) = Change.Value.LongLength
            Next
            Return Result
        End Function

        Private Function Listing() As Dictionary(Of String, Long)
            Dim Info As New FileInfo(mPath)
            If Not Info.Exists OrElse Info.Length = 0 Then Return New Dictionary(Of String, Long)
            Dim Stamp As String = Info.LastWriteTimeUtc.Ticks & ":" & Info.Length
            If Stamp <> ListedStamp Then
                Listed = New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
                ListedTimes = New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)
                Using Zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(mPath)
                    For Each Entry In Zip.Entries
                        If Not Entry.FullName.EndsWith("/") Then Listed(Entry.FullName) = Entry.Length
                        ListedTimes(Entry.FullName) = Entry.LastWriteTime.DateTime
                    Next
                End Using
                ListedStamp = Stamp
            End If
            Return Listed
        End Function

        ''' <summary>The time stored with an entry, or that of its pending content.</summary>
        Friend Function Time(ByVal FullName As String) As Date
            Dim Name As String = Key(FullName)
            If Pending.ContainsKey(Name) Then Return PendingTimes(Name)
            Listing()
            Return ListedTimes(Name)
        End Function

        Friend Sub Extract(ByVal FullName As String, ByVal Output As Stream)
            Dim Name As String = Key(FullName)
            Dim Content As Byte() = Nothing
            If Pending.TryGetValue(Name, Content) Then
                If Content Is Nothing Then Throw New FileNotFoundException("The archive has no entry " & FullName)
                Output.Write(Content, 0, Content.Length)
            Else
                ' SharpZipLib refuses an encrypted entry without a password; the CRC refuses a wrong one.
                Using Zip As New SZL.ZipFile(mPath), Buffer As New MemoryStream
                    If Not String.IsNullOrEmpty(DefaultDecryptionPassword) Then Zip.Password = DefaultDecryptionPassword
                    Dim Index As Integer = Zip.FindEntry(Name, True)
                    If Index < 0 Then Throw New FileNotFoundException("The archive has no entry " & FullName)
                    Using Input As Stream = Zip.GetInputStream(Index)
                        Input.CopyTo(Buffer)
                    End Using
                    Dim Crc As New ICSharpCode.SharpZipLib.Checksum.Crc32
                    Crc.Update(Buffer.ToArray)
                    If Crc.Value <> Zip(Index).Crc Then Throw New IOException("Wrong password or damaged entry: " & FullName)
                    Buffer.WriteTo(Output)
                End Using
            End If
        End Sub

        Public Overloads Function GetFiles(ByVal Events As ZipEvents, ByVal UserData As Object, ByVal Recursive As Boolean) As AbstractFile()
            Try
                Return GetFiles(Recursive)
            Catch ex As Exception
                If Events IsNot Nothing Then Events.OnItemException(New ItemExceptionEventArgs(Me, ex, UserData))
                Throw
            End Try
        End Function
#End Region

    End Class

End Namespace
