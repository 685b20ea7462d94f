Imports System.IO

Namespace NorlaRix.Text
''' <summary>
''' Conversions between text, bytes and streams. The plain versions use the Windows ANSI code page
''' 1252, which turns each of the 256 byte values into one character and back, so crypted bytes
''' survive as text. The U versions use UTF-16 (UnicodeEncoding).
''' </summary>
Public NotInheritable Class Encoding

    Private Shared ReadOnly Ansi As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
    Private Shared ReadOnly Oem As System.Text.Encoding = System.Text.Encoding.GetEncoding(850)

    Public Shared Function TextToBytes(ByVal Text As String) As Byte()
        Return Ansi.GetBytes(Text)
    End Function

    Public Shared Function BytesToText(ByVal Bytes() As Byte) As String
        Return Ansi.GetString(Bytes)
    End Function

    Public Shared Function TextToBytesU(ByVal Text As String) As Byte()
        Return System.Text.Encoding.Unicode.GetBytes(Text)
    End Function

    Public Shared Function BytesToTextU(ByVal Bytes() As Byte) As String
        Return System.Text.Encoding.Unicode.GetString(Bytes)
    End Function

    ''' <summary>
    ''' The whole stream from its start, so a stream just written gives everything written.
    ''' </summary>
    Public Shared Function StreamToBytes(ByVal Stream As Stream) As Byte()
        If Stream.CanSeek Then Stream.Position = 0
        Using m As New MemoryStream
            Stream.CopyTo(m)
            Return m.ToArray
        End Using
    End Function

    Public Shared Function StreamToText(ByVal Stream As Stream) As String
        Return BytesToText(StreamToBytes(Stream))
    End Function

    Public Shared Function BytesToStream(ByVal Bytes() As Byte) As MemoryStream
        Return New MemoryStream(Bytes)
    End Function

    ''' <summary>
    ''' Three digits a byte, as Crypt.EncryptToBytesText writes them: {1, 255} gives "001255".
    ''' </summary>
    Public Shared Function BytesToDigits(ByVal Bytes() As Byte) As String
        If Bytes Is Nothing Then Return String.Empty
        Dim S As New System.Text.StringBuilder
        For Each B As Byte In Bytes
            S.Append(B.ToString("000"))
        Next
        Return S.ToString
    End Function

    Public Shared Function DigitsToBytes(ByVal Digits As String) As Byte()
        If Digits Is Nothing Then Digits = String.Empty
        Dim Bytes(Digits.Length \ 3 - 1) As Byte
        For i As Integer = 0 To Bytes.Length - 1
            Bytes(i) = CByte(Digits.Substring(i * 3, 3))
        Next
        Return Bytes
    End Function

    ''' <summary>
    ''' OEM (code page 850) text read as ANSI bytes, turned into ANSI text, as user32 OemToChar does.
    ''' </summary>
    Public Shared Function AnsiOf(ByVal Text As String) As String
        Return Oem.GetString(Ansi.GetBytes(Text))
    End Function

    ''' <summary>
    ''' ANSI text turned into OEM (code page 850), as user32 CharToOem does.
    ''' </summary>
    Public Shared Function OemOf(ByVal Text As String) As String
        Return Ansi.GetString(Oem.GetBytes(Text))
    End Function

End Class
End Namespace
