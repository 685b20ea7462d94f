' Compresses a file, a set of files or a byte array, and reverses each, using a settable temporary
' directory.
Namespace NorlaRix.Data

   Public Interface ICompressor
      Function Compress(File As File) As File
      Function Compress(Files As Files) As File
      Function Compress(Content As Byte()) As Byte()
      Function Decompress(ZippedFile As File) As Files
      Function Decompress(ZippedContent As Byte()) As Byte()
      Property TempDir As Dir
   End Interface

End Namespace
