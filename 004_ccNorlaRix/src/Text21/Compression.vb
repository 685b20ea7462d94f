Imports Xceed.Compression
Namespace Text21

    Public Class Compression

        Public Shared Function Compress(ByVal Text As String) As String
            ' The key is set on every call, so either method works without prior setup.
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-ZIP-LICENSE-KEY"
            ' Text becomes bytes in the code page 1252, which keeps every byte value as one
            ' character; Decompress uses the same encoding to get them back.
            Dim Original() As Byte = NorlaRix.Text.Encoding.TextToBytes(Text)

            Dim Compressed() As Byte = QuickCompression.Compress(Original)

            Return NorlaRix.Text.Encoding.BytesToText(Compressed)
        End Function

        Public Shared Function Decompress(ByVal Text As String) As String
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-ZIP-LICENSE-KEY"
            Dim Compressed() As Byte = NorlaRix.Text.Encoding.TextToBytes(Text)

            Dim Decompressed() As Byte = QuickCompression.Decompress(Compressed)

            Return NorlaRix.Text.Encoding.BytesToText(Decompressed)
        End Function

    End Class

End Namespace
