' Extends FileSystemEventArgs with whether the changed entry is a directory, and with its previous
' Dir or File object. The Dir or File wrapper for FullPath is built lazily on first access.
' IsDirectory decides which of the two properties can ever return an object; the other always
' returns Nothing.
Namespace NorlaRix.Data

Public Class DirectoryChangeEventArgs
    Inherits System.IO.FileSystemEventArgs
    Public ReadOnly IsDirectory As Boolean
    Public ReadOnly OldDir As Dir
    Public ReadOnly OldFile As File

    Private mDir As Dir
    Private mFile As File

    Friend Sub New(Path As String, Name As String, IsDirectory As Boolean, ChangeType As IO.WatcherChangeTypes, OldDir As Dir, OldFile As File)
        ' The base constructor takes the change type, the containing directory and the entry name,
        ' and it builds FullPath from the directory and the name.
        MyBase.New(ChangeType, Path, Name)
        Me.IsDirectory = IsDirectory
        Me.OldDir = OldDir
        Me.OldFile = OldFile
    End Sub

    Public ReadOnly Property Dir As Dir
        Get
            ' The wrapper is created once and cached, so repeated reads return the same instance.
            If IsDirectory AndAlso mDir Is Nothing Then mDir = New Dir(Me.FullPath)
            Return mDir 'gibs schon
        End Get
    End Property

    Public ReadOnly Property File As File
        Get
            If Not IsDirectory AndAlso mFile Is Nothing Then mFile = New File(Me.FullPath)
            Return mFile 'gibs schon
        End Get
    End Property


End Class
End Namespace
