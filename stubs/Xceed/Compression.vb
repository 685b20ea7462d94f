' Stand-in written for this code base: the Xceed.Compression members that 004_ccNorlaRix calls, not
' the vendor's library. QuickCompression gives raw deflate (System.IO.Compression.DeflateStream),
' which is not the vendor's format: data compressed by the real library can't be read back.
Imports System.IO.Compression

Namespace Xceed.Compression

    Public Enum CompressionLevel
        Highest
    End Enum

    Public Enum CompressionMethod
        Deflated
    End Enum

    ''' <summary>The LicenseKey is only stored.</summary>
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class

    Public NotInheritable Class QuickCompression
        Public Shared Function Compress(ByVal Buffer As Byte()) As Byte()
            Using Output As New MemoryStream
                Using Deflate As New DeflateStream(Output, System.IO.Compression.CompressionLevel.Optimal, True)
                    Deflate.Write(Buffer, 0, Buffer.Length)
                End Using
                Return Output.ToArray
            End Using
        End Function

        Public Shared Function Decompress(ByVal Buffer As Byte()) As Byte()
            Using Input As New MemoryStream(Buffer), Deflate As New DeflateStream(Input, CompressionMode.Decompress), Output As New MemoryStream
                Deflate.CopyTo(Output)
                Return Output.ToArray
            End Using
        End Function
    End Class

End Namespace
