Imports Xceed.Compression
Namespace Text21

    Public Class Compression

        Public Shared Function Compress(ByVal Text As String) As String
            ' The key is set on every call, so either method works without prior setup.
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-ZIP-LICENSE-KEY"
            ' Text becomes bytes in the system default code page; Decompress uses the same
            ' encoding to get them back.
            Dim Original() As Byte = System.Text.Encoding.Default.GetBytes(Text)

            Dim Compressed() As Byte = QuickCompression.Compress(Original)

            Return System.Text.Encoding.Default.GetString(Compressed)
        End Function

        Public Shared Function Decompress(ByVal Text As String) As String
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-ZIP-LICENSE-KEY"
            Dim Original() As Byte = System.Text.Encoding.Default.GetBytes(Text)

            Dim Decompressed() As Byte = QuickCompression.Decompress(Original)

            Return System.Text.Encoding.Default.GetString(Decompressed)
        End Function

    End Class

End Namespace
