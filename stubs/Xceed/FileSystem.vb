' Stand-in written for this code base: the Xceed.FileSystem types and members that 004_ccNorlaRix
' calls (disk, memory and zipped files and folders, and copying between them), not the vendor's
' library. Disk paths given with "\" are read with "/" on Unix.
Imports Xceed.Zip

Namespace Xceed.FileSystem

    Public MustInherit Class FileSystemItem
        Public MustOverride ReadOnly Property FullName As String

        Public Overridable Property Name As String
            Get
                Dim s As String = FullName.TrimEnd("\"c, "/"c)
                Return s.Substring(s.LastIndexOfAny({"\"c, "/"c}) + 1)
            End Get
            Set(ByVal value As String)
                Throw New NotSupportedException("This item can't be renamed.")
            End Set
        End Property

        Friend Shared Function DiskPath(ByVal Path As String) As String
            If System.IO.Path.DirectorySeparatorChar = "/"c Then Return Path.Replace("\"c, "/"c)
            Return Path
        End Function

        ''' <summary>Copies each file into its folder, raising ItemProgression after each file and
        ''' ItemException (then throwing on) when one fails.</summary>
        Friend Shared Sub CopyItems(ByVal Events As ZipEvents, ByVal UserData As Object, ByVal Items As List(Of KeyValuePair(Of AbstractFile, AbstractFolder)), ByVal Replace As Boolean)
            Dim AllItems As New ItemProgressionInfo
            For Each Item In Items
                AllItems.Total += Item.Key.Size
            Next
            For Each Item In Items
                Dim Target As AbstractFile
                Try
                    Target = Item.Value.WriteFile(Item.Key.Name, Item.Key, Replace)
                Catch ex As Exception
                    If Events IsNot Nothing Then Events.OnItemException(New ItemExceptionEventArgs(Item.Key, ex, UserData))
                    Throw
                End Try
                AllItems.Processed += Item.Key.Size
                If Events IsNot Nothing Then Events.OnItemProgression(New ItemProgressionEventArgs(Item.Key, Target, AllItems, UserData))
            Next
        End Sub
    End Class

    Public MustInherit Class AbstractFile : Inherits FileSystemItem
        Public MustOverride ReadOnly Property Exists As Boolean
        Public MustOverride Sub Delete()
        Friend MustOverride ReadOnly Property Size As Long
        Friend MustOverride Sub WriteTo(ByVal Output As Stream)

        ''' <summary>The time the file was last written; a file in memory is written now.</summary>
        Friend Overridable ReadOnly Property LastWriteTime As Date
            Get
                Return Date.Now
            End Get
        End Property

        Public Function CopyTo(ByVal Events As ZipEvents, ByVal UserData As Object, ByVal DestinationFolder As AbstractFolder, ByVal ReplaceExistingFiles As Boolean) As AbstractFile
            Dim Items As New List(Of KeyValuePair(Of AbstractFile, AbstractFolder)) From {New KeyValuePair(Of AbstractFile, AbstractFolder)(Me, DestinationFolder)}
            CopyItems(Events, UserData, Items, ReplaceExistingFiles)
            Return DestinationFolder.GetFile(Name)
        End Function
    End Class

    Public MustInherit Class AbstractFolder : Inherits FileSystemItem
        Public MustOverride Function GetFolder(ByVal FolderName As String) As AbstractFolder
        Public MustOverride Function GetFile(ByVal FileName As String) As AbstractFile
        Friend MustOverride Function Files() As List(Of AbstractFile)
        Friend MustOverride Function Folders() As List(Of AbstractFolder)
        Friend MustOverride Function WriteFile(ByVal FileName As String, ByVal Source As AbstractFile, ByVal Replace As Boolean) As AbstractFile

        ''' <summary>Copies the files whose name fits Filter (a name or a pattern with * and ?;
        ''' empty for all), with sub-folders when Recursive.</summary>
        Public Sub CopyFilesTo(ByVal Events As ZipEvents, ByVal UserData As Object, ByVal DestinationFolder As AbstractFolder, ByVal Recursive As Boolean, ByVal ReplaceExistingFiles As Boolean, ByVal Filter As String)
            Dim Items As New List(Of KeyValuePair(Of AbstractFile, AbstractFolder))
            Collect(Items, DestinationFolder, Recursive, Filter)
            CopyItems(Events, UserData, Items, ReplaceExistingFiles)
        End Sub

        Private Sub Collect(ByVal Items As List(Of KeyValuePair(Of AbstractFile, AbstractFolder)), ByVal Destination As AbstractFolder, ByVal Recursive As Boolean, ByVal Filter As String)
            For Each File As AbstractFile In Files()
                If Fits(File.Name, Filter) Then Items.Add(New KeyValuePair(Of AbstractFile, AbstractFolder)(File, Destination))
            Next
            If Recursive Then
                For Each Folder As AbstractFolder In Folders()
                    Folder.Collect(Items, Destination.GetFolder(Folder.Name), Recursive, Filter)
                Next
            End If
        End Sub

        Private Shared Function Fits(ByVal Name As String, ByVal Filter As String) As Boolean
            If String.IsNullOrEmpty(Filter) OrElse String.Equals(Name, Filter, StringComparison.OrdinalIgnoreCase) Then Return True
            Return Name.ToLower Like Filter.ToLower
        End Function
    End Class

#Region "Disk"
    Public Class DiskFile : Inherits AbstractFile
        Private ReadOnly mPath As String

        Public Sub New(ByVal FullName As String)
            mPath = DiskPath(FullName)
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return mPath
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return IO.File.Exists(mPath)
            End Get
        End Property

        Public Sub Create()
            IO.File.Create(mPath).Dispose()
        End Sub

        Public Overrides Sub Delete()
            IO.File.Delete(mPath)
        End Sub

        Friend Overrides ReadOnly Property Size As Long
            Get
                Return New FileInfo(mPath).Length
            End Get
        End Property

        Friend Overrides Sub WriteTo(ByVal Output As Stream)
            Using Input As Stream = IO.File.OpenRead(mPath)
                Input.CopyTo(Output)
            End Using
        End Sub

        Friend Overrides ReadOnly Property LastWriteTime As Date
            Get
                Return IO.File.GetLastWriteTime(mPath)
            End Get
        End Property
    End Class

    Public Class DiskFolder : Inherits AbstractFolder
        Private ReadOnly mPath As String

        Public Sub New(ByVal FullName As String)
            mPath = DiskPath(FullName)
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return mPath
            End Get
        End Property

        Public Overrides Function GetFolder(ByVal FolderName As String) As AbstractFolder
            Return New DiskFolder(Path.Combine(mPath, DiskPath(FolderName)))
        End Function

        Public Overrides Function GetFile(ByVal FileName As String) As AbstractFile
            Return New DiskFile(Path.Combine(mPath, DiskPath(FileName)))
        End Function

        Friend Overrides Function Files() As List(Of AbstractFile)
            If Not Directory.Exists(mPath) Then Return New List(Of AbstractFile)
            Return Directory.GetFiles(mPath).Select(Function(f) CType(New DiskFile(f), AbstractFile)).ToList
        End Function

        Friend Overrides Function Folders() As List(Of AbstractFolder)
            If Not Directory.Exists(mPath) Then Return New List(Of AbstractFolder)
            Return Directory.GetDirectories(mPath).Select(Function(f) CType(New DiskFolder(f), AbstractFolder)).ToList
        End Function

        Friend Overrides Function WriteFile(ByVal FileName As String, ByVal Source As AbstractFile, ByVal Replace As Boolean) As AbstractFile
            Directory.CreateDirectory(mPath)
            Dim Target As String = Path.Combine(mPath, FileName)
            If Not Replace AndAlso IO.File.Exists(Target) Then Throw New IOException("The file already exists: " & Target)
            Try
                Using Output As Stream = IO.File.Create(Target)
                    Source.WriteTo(Output)
                End Using
                IO.File.SetLastWriteTime(Target, Source.LastWriteTime)
            Catch
                ' No half-written file is left behind (e.g. after a wrong zip password).
                IO.File.Delete(Target)
                Throw
            End Try
            Return New DiskFile(Target)
        End Function
    End Class
#End Region

#Region "Memory"
    ''' <summary>A folder whose files are kept in memory, shared with its sub-folders.</summary>
    Public Class MemoryFolder : Inherits AbstractFolder
        Private ReadOnly mPath As String
        Private ReadOnly Store As Dictionary(Of String, Byte())

        Public Sub New(ByVal FullName As String)
            Me.New(FullName, New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase))
        End Sub

        Private Sub New(ByVal FullName As String, ByVal Store As Dictionary(Of String, Byte()))
            mPath = FullName.TrimEnd("\"c)
            Me.Store = Store
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return mPath
            End Get
        End Property

        Public Overrides Function GetFolder(ByVal FolderName As String) As AbstractFolder
            Return New MemoryFolder(mPath & "\" & FolderName.Trim("\"c), Store)
        End Function

        Public Overrides Function GetFile(ByVal FileName As String) As AbstractFile
            Return New MemoryFile(mPath & "\" & FileName.Trim("\"c), Store)
        End Function

        Friend Overrides Function Files() As List(Of AbstractFile)
            Return Store.Keys.Where(Function(k) k.StartsWith(mPath & "\", StringComparison.OrdinalIgnoreCase) AndAlso k.IndexOf("\"c, mPath.Length + 1) < 0).
                Select(Function(k) CType(New MemoryFile(k, Store), AbstractFile)).ToList
        End Function

        Friend Overrides Function Folders() As List(Of AbstractFolder)
            Return Store.Keys.Where(Function(k) k.StartsWith(mPath & "\", StringComparison.OrdinalIgnoreCase) AndAlso k.IndexOf("\"c, mPath.Length + 1) > 0).
                Select(Function(k) k.Substring(0, k.IndexOf("\"c, mPath.Length + 1))).Distinct(StringComparer.OrdinalIgnoreCase).
                Select(Function(k) CType(New MemoryFolder(k, Store), AbstractFolder)).ToList
        End Function

        Friend Overrides Function WriteFile(ByVal FileName As String, ByVal Source As AbstractFile, ByVal Replace As Boolean) As AbstractFile
            Dim Target As AbstractFile = GetFile(FileName)
            If Not Replace AndAlso Target.Exists Then Throw New IOException("The file already exists: " & Target.FullName)
            Using Output As New MemoryStream
                Source.WriteTo(Output)
                Store(Target.FullName) = Output.ToArray
            End Using
            Return Target
        End Function
    End Class

    Friend Class MemoryFile : Inherits AbstractFile
        Private ReadOnly mPath As String
        Private ReadOnly Store As Dictionary(Of String, Byte())

        Friend Sub New(ByVal FullName As String, ByVal Store As Dictionary(Of String, Byte()))
            mPath = FullName
            Me.Store = Store
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return mPath
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return Store.ContainsKey(mPath)
            End Get
        End Property

        Public Overrides Sub Delete()
            Store.Remove(mPath)
        End Sub

        Friend Overrides ReadOnly Property Size As Long
            Get
                Return Store(mPath).LongLength
            End Get
        End Property

        Friend Overrides Sub WriteTo(ByVal Output As Stream)
            Output.Write(Store(mPath), 0, Store(mPath).Length)
        End Sub
    End Class
#End Region

#Region "Events"
    Public Class ItemProgressionInfo
        Public Property Processed As Long
        Public Property Total As Long

        Public ReadOnly Property Percent As Integer
            Get
                If Total <= 0 Then Return 100
                Return CInt(Processed * 100 \ Total)
            End Get
        End Property
    End Class

    Public Class ItemProgressionEventArgs : Inherits EventArgs
        Public ReadOnly Property CurrentItem As FileSystemItem
        Public ReadOnly Property TargetItem As FileSystemItem
        Public ReadOnly Property AllItems As ItemProgressionInfo
        Public ReadOnly Property UserData As Object

        Friend Sub New(ByVal CurrentItem As FileSystemItem, ByVal TargetItem As FileSystemItem, ByVal AllItems As ItemProgressionInfo, ByVal UserData As Object)
            Me.CurrentItem = CurrentItem
            Me.TargetItem = TargetItem
            Me.AllItems = AllItems
            Me.UserData = UserData
        End Sub
    End Class

    Public Class ItemExceptionEventArgs : Inherits EventArgs
        Public ReadOnly Property CurrentItem As FileSystemItem
        Public ReadOnly Property Exception As Exception
        Public ReadOnly Property UserData As Object

        Friend Sub New(ByVal CurrentItem As FileSystemItem, ByVal Exception As Exception, ByVal UserData As Object)
            Me.CurrentItem = CurrentItem
            Me.Exception = Exception
            Me.UserData = UserData
        End Sub
    End Class
#End Region

End Namespace
