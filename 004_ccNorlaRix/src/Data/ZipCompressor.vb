' Implements ICompressor by writing data to temporary files and packing them into a ZipFile held
' in mZipFile. ZipFile() creates that archive on demand under a GUID name in TempDir. Byte
' compression deletes the archive after reading its bytes. File compression clears the field first
' and returns the archive for the caller to keep.
Namespace Data

    Public Class ZipCompressor : Implements ICompressor

        Private mZipFile As ZipFile
        Private Function ZipFile() As ZipFile
            If mZipFile Is Nothing Then mZipFile = New ZipFile(TempDir.File(Guid.NewGuid.ToString & ".tmp").LongName)
            Return mZipFile
        End Function

        Private mTempDir As Dir
        Public Property TempDir() As Dir Implements ICompressor.TempDir
            Get
                ' Falls back to the application temp directory on first read unless a directory
                ' was set.
                If mTempDir Is Nothing Then mTempDir = Application.Directories.TempDir
                Return mTempDir
            End Get
            Set(ByVal value As Dir)
                mTempDir = value
            End Set
        End Property

        Public Function Compress(ByVal Content() As Byte) As Byte() Implements ICompressor.Compress
            Dim File As File = TempDir.File(Guid.NewGuid.ToString & ".tmp")
            File.Binary = Content
            ZipFile.Add(File)
            Compress = ZipFile.Binary
            ZipFile.Delete()
            ' Cleared so the next call creates a new archive instead of reusing the deleted one.
            mZipFile = Nothing
        End Function

        Public Function Compress(ByVal File As File) As File Implements ICompressor.Compress
            ' Reset first so the new archive holds only the files of this call.
            mZipFile = Nothing
            ZipFile.Add(File)
            Return ZipFile()
        End Function

        Public Function Compress(ByVal Files As Files) As File Implements ICompressor.Compress
            mZipFile = Nothing
            For Each File As File In Files
                ZipFile.Add(File)
            Next
            Return ZipFile()
        End Function

        Public Function Decompress(ByVal ZippedContent() As Byte) As Byte() Implements ICompressor.Decompress
            Dim File As File = TempDir.File(Guid.NewGuid.ToString & ".tmp")
            File.Binary = ZippedContent
            Dim ZipFile As New ZipFile(File)
            ' Only the first entry is read. For an empty archive the function returns Nothing.
            If Not ZipFile.IsEmpty Then
                Dim Entry As File = ZipFile.File(0)
                Decompress = Entry.Binary()
                Entry.Delete()
            End If
            File.Delete()
        End Function

        Public Function Decompress(ByVal ZippedFile As File) As Files Implements ICompressor.Decompress
            Dim ZipFile As New ZipFile(ZippedFile)
            Return ZipFile.Files()
        End Function

    End Class
End Namespace
