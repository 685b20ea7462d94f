' Sets the Xceed licence key on construction and copies one stream into another in fixed-size
' chunks.
Imports Xceed.Compression, System.IO

Namespace Data

    Friend Class FileCompression

        Private BufferSize As Integer = 32768

        Sub New()
            Licenser.LicenseKey = "YOUR-XCEED-COMPRESSION-LICENSE-KEY"
        End Sub

        Private Sub CopyStream(ByVal sourceStream As Stream, ByVal destStream As Stream)
            Try
                ' VB array bounds are inclusive, so the buffer holds BufferSize + 1 = 32769 bytes.
                Dim Buffer() As Byte = New Byte(BufferSize) {}
                Dim BytesRead As Integer = sourceStream.Read(Buffer, 0, Buffer.Length)
                Do While (BytesRead > 0)
                    destStream.Write(Buffer, 0, BytesRead)
                    BytesRead = sourceStream.Read(Buffer, 0, Buffer.Length)
                Loop
            Finally
                ' Both streams are closed even when a read or write fails, so callers must not
                ' reuse either stream afterwards.
                sourceStream.Close()
                destStream.Close()
            End Try
        End Sub

    End Class
End Namespace
