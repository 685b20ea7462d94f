Option Compare Text
Imports cc.NorlaRix.Data
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports cc.NorlaRix.Execution
Imports System.Windows.Forms

Namespace NorlaRix.Security
Public NotInheritable Class Crypt
    ''' <summary>
    ''' Pairs a passphrase with an optional salt for the SetKey(CrypterKey) overload. With the
    ''' one-argument constructor Salt stays Nothing, which SetKey treats as empty and replaces with
    ''' Key.
    ''' </summary>
    Public Class CrypterKey
        Public Key As String
        Public Salt As String
        Public Sub New(ByVal Key As String)
            Me.Key = Key
        End Sub
        Public Sub New(ByVal Key As String, ByVal Salt As String)
            Me.Key = Key
            Me.Salt = Salt
        End Sub
    End Class
    ''' <summary>
    ''' DES key and initialisation vector. Both are eight bytes: the size set here, and the size of
    ''' every Hash.HashBytes result, since each one ends in Unite.
    ''' </summary>
    Private CryptoKey() As Byte
    Private InitVector() As Byte
    Public Sub New()
        ReDim Me.CryptoKey(7)
        ReDim Me.InitVector(7)
    End Sub
    Public Sub New(ByVal Key As String)
        ReDim Me.CryptoKey(7)
        ReDim Me.InitVector(7)
        Me.SetKey(Key)
    End Sub
    Public Sub New(ByVal Key As CrypterKey)
        ReDim Me.CryptoKey(7)
        ReDim Me.InitVector(7)
        Me.SetKey(Key)
    End Sub
    ''' <summary>
    ''' Derives the key from the passphrase and the IV from the key, so the same passphrase always
    ''' yields the same key and IV pair.
    ''' </summary>
    Public Sub SetKey(ByVal Value As String)
        Me.CryptoKey = Hash.HashBytes(Value)
        Me.InitVector = Hash.HashBytes(Me.CryptoKey)
    End Sub
    ''' <summary>
    ''' With a salt, the key is the salted hash of the passphrase hash. The IV is the salted hash of
    ''' the IV the instance already holds, so the resulting IV depends on which constructor or
    ''' SetKey ran before.
    ''' </summary>
    Public Sub SetKey(ByVal Value As String, ByVal Salt As String)
        ' A Nothing salt also compares equal to "" here, and in either case the passphrase serves
        ' as its own salt.
        If Salt = "" Then Salt = Value
        Dim SaltBytes() As Byte = Hash.HashBytes(Salt)
        Me.CryptoKey = Hash.HashBytes(Value)
        Me.CryptoKey = Hash.HashBytes(Me.CryptoKey, SaltBytes)
        Me.InitVector = Hash.HashBytes(Me.InitVector, SaltBytes)
    End Sub
    Public Sub SetKey(ByVal Key As CrypterKey)
        Me.SetKey(Key.Key, Key.Salt)
    End Sub
    Public Shared Function TextToBytes(ByVal Text As String) As Byte()
        Return cc.NorlaRix.Text.Encoding.TextToBytes(Text)
    End Function
    ''' <summary>
    ''' Encrypts the value, then writes each byte of the resulting text's bytes as three decimal
    ''' digits; for example, bytes 7 and 200 become "007200". DecryptFromBytesText reverses this.
    ''' </summary>
    Public Function EncryptToBytesText(ByVal Value As String) As String
        Dim Bytes() As Byte = Crypt.TextToBytes(Me.EncryptString(Value))
        Dim Result As String = ""
        For Each B As Byte In Bytes
            Result &= B.ToString("000")
        Next
        Return Result
    End Function
    Public Function DecryptFromBytesText(ByVal Value As String) As String
        ' Expects a length that is a multiple of three; nine digits give an upper bound of 2,
        ' which means three bytes. Each three-digit group is parsed with Val back into one byte.
        Dim Bytes(Value.Length / 3 - 1) As Byte
        For i As Integer = 0 To Value.Length - 1 Step 3
            Dim B As Byte = Val(Value.Substring(i, 3))
            Bytes(i / 3) = B
        Next
        Return Me.DecryptString(Crypt.BytesToText(Bytes))
    End Function
    ''' <summary>
    ''' Produces UTF-16 little-endian bytes. The decrypting stream readers use the same encoding, so
    ''' text written by Encrypt(FileName, String) reads back through GetDecryptStream.
    ''' </summary>
    Public Shared Function TextToUniBytes(ByVal Text As String) As Byte()
        Dim Enc As UnicodeEncoding = New UnicodeEncoding
        Return Enc.GetBytes(Text)
    End Function
    Public Shared Function BytesToText(ByVal Bytes() As Byte) As String
        If IsNothing(Bytes) Then Return String.Empty
        Return Text.Encoding.BytesToText(Bytes)
    End Function
    ''' <summary>
    ''' Empty or Nothing input returns Nothing rather than ciphertext, and DecryptString treats an
    ''' empty value the same way. The U variants differ only in using the BytesToTextU/TextToBytesU
    ''' pair, so each result must be decrypted by its matching method.
    ''' </summary>
    Public Function EncryptString(ByVal Value As String) As String
        If Value = "" Then Return Nothing
        Return Text.Encoding.BytesToText(Me.Encrypt(Value))
    End Function
    Public Function EncryptStringU(ByVal Value As String) As String
        If Value = "" Then Return Nothing
        Return Text.Encoding.BytesToTextU(Me.Encrypt(Value))
    End Function
    ''' <summary>
    ''' Legacy text form: each byte is written as a decimal number, joined by dashes, such as
    ''' "12-0-255". An empty array gives Nothing, and TextToBytesOld parses this form back.
    ''' </summary>
    Public Shared Function BytesToTextOld(ByVal Bytes() As Byte) As String
        If Bytes.Length = 0 Then
            Return Nothing
        End If
        Dim S As New StringBuilder
        For Each B As Byte In Bytes
            S.Append(B.ToString)
            S.Append("-")
        Next
        ' Drops the dash appended after the last byte.
        S.Remove(S.ToString.Length - 1, 1)
        Return S.ToString
    End Function
    ''' <summary>
    ''' Pulls the plaintext through a read-mode CryptoStream in 4096-byte chunks until Read returns
    ''' zero. The final padded DES block arrives in the last non-empty read.
    ''' </summary>
    Public Function Encrypt(ByVal Stream As String) As Byte()
        Dim SourceBytes() As Byte = Crypt.TextToBytes(Stream)
        Dim Buffer(4096) As Byte

        Dim EncProv As New DESCryptoServiceProvider()

        Dim sourceStream As New System.IO.MemoryStream()
        Dim targetStream As New System.IO.MemoryStream()
        Dim DataSize As Integer = 0
        sourceStream = New System.IO.MemoryStream(SourceBytes)
        targetStream = New System.IO.MemoryStream()
        Dim Transform As ICryptoTransform = EncProv.CreateEncryptor(Me.CryptoKey, Me.InitVector)
        Dim Stream2 As New CryptoStream(sourceStream, Transform, CryptoStreamMode.Read)
        Do
            DataSize = Stream2.Read(Buffer, 0, 4096)
            targetStream.Write(Buffer, 0, DataSize)
        Loop While DataSize > 0
        sourceStream.Close()
        targetStream.Close()

        ' MemoryStream.ToArray still returns the written bytes after Close.
        Return targetStream.ToArray
    End Function
    ''' <summary>
    ''' Writes the whole input through a write-mode CryptoStream into memory. FlushFinalBlock must
    ''' run before the buffer is read so that the padded last block is included. Any exception
    ''' yields Nothing.
    ''' </summary>
    Public Function EncryptFileContent(ByVal Stream As Stream) As String
        Try
            Dim SourceBytes() As Byte = Text.Encoding.StreamToBytes(Stream)
            Dim Transform As ICryptoTransform = New DESCryptoServiceProvider().CreateEncryptor(Me.CryptoKey, Me.InitVector)
            Dim MemoryStream As New System.IO.MemoryStream()
            Dim Stream2 As New CryptoStream(MemoryStream, Transform, CryptoStreamMode.Write)
            Stream2.Write(SourceBytes, 0, SourceBytes.Length)
            Stream2.FlushFinalBlock()
            Dim S As String = Text.Encoding.StreamToText(MemoryStream)
            Stream2.Close()
            MemoryStream.Close()
            Return S
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Set by the Data.File Encrypt and Decrypt overloads: cleared when they start, and holding the
    ''' exception when they fail.
    ''' </summary>
    Public LastEx As Exception
    ''' <summary>
    ''' Streams a Data.File through DES into the target path. Returns False for an empty source or
    ''' on any exception, which is kept in LastEx; reaching End Function without Return yields the
    ''' Boolean default False.
    ''' </summary>
    Public Function Encrypt(ByVal SourceFile As Data.File, ByVal TargetFile As Data.File) As Boolean
        Me.LastEx = Nothing
        Dim Length As Integer = SourceFile.Length
        If Length = 0 Then Return False
        Dim _CryptStream As CryptoStream = Nothing
        Dim _fs As FileStream = Nothing
        Try
            Dim Transform As ICryptoTransform = New DESCryptoServiceProvider().CreateEncryptor(Me.CryptoKey, Me.InitVector)
            _fs = New FileStream(TargetFile.LongName, FileMode.Create, FileAccess.Write)
            _CryptStream = New CryptoStream(_fs, Transform, CryptoStreamMode.Write)
            Dim BufferLength As Integer = 1024
            ' Chunk size grows with file size: under 1 MiB it stays at 1024 bytes, under 10 MiB it
            ' is 512 KiB, under 100 MiB it is 5 MiB, and otherwise it is 10 MiB.
            Select Case Length
                Case Is < &H100000
                Case Is < &HA00000 : BufferLength = &H80000  '512K
                Case Is < &H6400000 : BufferLength = &H500000   '5M
                Case Is < &H40000000 : BufferLength = &HA00000  '10M
                Case Else : BufferLength = &HA00000
            End Select
            ' Count is the last zero-based chunk index, so the loop reads Count + 1 chunks. A
            ' 3000-byte file with 1024-byte chunks gives Count 2 and three reads.
            Dim Count As Integer = (Length - 1) \ BufferLength
            For i As Integer = 0 To Count
                Dim Bytes() As Byte = SourceFile.GetBinary(BufferLength)
                _CryptStream.Write(Bytes, 0, Bytes.Length)
                ' Progress reports the current chunk index against Count, so the last event
                ' carries i equal to Count.
                If Me.IsDoProgressEvents Then RaiseEvent Progressed(Me, New ProgressStateEventArgs(i, Count))
            Next
            SourceFile.GetBinaryEnd()
            ' Closing the CryptoStream writes the final padded block before the file stream is
            ' closed.
            _CryptStream.Close()
            _fs.Close()
            Return True
        Catch ex As Exception
            Me.LastEx = ex
            If _CryptStream IsNot Nothing Then _CryptStream.Close()
            If _fs IsNot Nothing Then _fs.Close()
        End Try
    End Function
    ''' <summary>
    ''' When True, the Data.File Encrypt and Decrypt overloads raise Progressed after each chunk.
    ''' </summary>
    Public IsDoProgressEvents As Boolean
    Public Event Progressed(ByVal sender As Object, ByVal e As ProgressStateEventArgs)
    ''' <summary>
    ''' Encodes the text as UTF-16 before encrypting it into the file.
    ''' </summary>
    Public Function Encrypt(ByVal FileName As String, ByVal Stream As String) As Boolean
        Dim Bytes() As Byte = Crypt.TextToUniBytes(Stream)
        Return Me.Encrypt(FileName, Bytes)
    End Function
    ''' <summary>
    ''' Any failure while reading the stream or writing the file yields False.
    ''' </summary>
    Public Function Encrypt(ByVal FileName As String, ByVal Stream As System.IO.Stream) As Boolean
        Try
            Dim Bytes() As Byte = Text.Encoding.StreamToBytes(Stream)
            Return Me.Encrypt(FileName, Bytes)
        Catch ex As Exception
        End Try
    End Function
    Public Function Encrypt(ByVal FileName As String, ByVal Bytes() As Byte) As Boolean
        Try
            Dim Transform As ICryptoTransform = New DESCryptoServiceProvider().CreateEncryptor(Me.CryptoKey, Me.InitVector)
            Dim Fs As FileStream = New FileStream(FileName, FileMode.Create, FileAccess.Write)
            Dim CS As CryptoStream = New CryptoStream(Fs, Transform, CryptoStreamMode.Write)
            CS.Write(Bytes, 0, Bytes.Length)
            ' Close flushes the final padded block, so it has to come before the file stream
            ' closes.
            CS.Close()
            Fs.Close()
            Return True
        Catch ex As Exception
        End Try
    End Function
    Public Function DecryptString(ByVal Value As String) As String
        If Value = String.Empty Then Return Nothing
        Dim Bytes() As Byte = Text.Encoding.TextToBytes(Value)
        Return Me.Decrypt(Bytes)
    End Function
    Public Function DecryptStringU(ByVal Value As String) As String
        If Value = String.Empty Then Return Nothing
        Dim Bytes() As Byte = Text.Encoding.TextToBytesU(Value)
        Return Me.Decrypt(Bytes)
    End Function
    ''' <summary>
    ''' Parses the dash-separated form of BytesToTextOld, converting each part implicitly to a Byte.
    ''' An empty text returns Nothing.
    ''' </summary>
    Public Shared Function TextToBytesOld(ByVal Text As String) As Byte()
        If Text = "" Then Return Nothing
        Dim Ls() As String = Text.Split("-".ToCharArray)
        Dim Bytes(Ls.Length - 1) As Byte
        For i As Integer = 0 To Ls.Length - 1
            Bytes(i) = Ls(i)
        Next
        Return Bytes
    End Function
    ''' <summary>
    ''' Opens FileName, decrypts it and returns the whole UTF-16 text. Closing the reader also
    ''' closes the CryptoStream and the file beneath it.
    ''' </summary>
    Public Function Decrypt(ByVal FileName As String, ByVal fs As System.IO.FileStream) As String
        Dim S As StreamReader = Me.GetDecryptStreamReader(FileName, fs)
        Dim Code As String = S.ReadToEnd
        S.Close()
        Return Code
    End Function
    Public Function GetDecryptStream(ByVal FileName As String) As TextReader
        Return Me.GetDecryptStream(FileName, Nothing)
    End Function
    ''' <summary>
    ''' The caller receives the opened FileStream through fs and must close the returned reader,
    ''' which keeps that file open until then.
    ''' </summary>
    Public Function GetDecryptStream(ByVal FileName As String, ByRef fs As FileStream) As TextReader
        Dim S As TextReader = Me.GetDecryptStreamReader(FileName, fs)
        Return S
    End Function
    ''' <summary>
    ''' Turns Content into bytes, decrypts them through a read-mode CryptoStream and decodes the
    ''' plaintext as UTF-16.
    ''' </summary>
    Public Function DecryptFileContent(ByVal Content As String) As String
        Dim Buffer As Byte() = Text.Encoding.TextToBytes(Content)
        Dim MemoryStream As System.IO.MemoryStream = New System.IO.MemoryStream(Buffer)
        Dim Transform As ICryptoTransform = New DESCryptoServiceProvider().CreateDecryptor(Me.CryptoKey, Me.InitVector)
        Dim DecryptStream As CryptoStream = New CryptoStream(MemoryStream, Transform, CryptoStreamMode.Read)
        Dim StreamReader As StreamReader = New StreamReader(DecryptStream, New UnicodeEncoding())
        Dim R As String = StreamReader.ReadToEnd()
        Return R
    End Function
    Private Function GetDecryptStreamReader(ByVal FileName As String) As StreamReader
        Return Me.GetDecryptStreamReader(FileName, Nothing)
    End Function
    Private Function GetDecryptStreamReader(ByVal FileName As String, ByRef fs As FileStream) As StreamReader
        Dim Transform As ICryptoTransform = New DESCryptoServiceProvider().CreateDecryptor(Me.CryptoKey, Me.InitVector)
        fs = New System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim DecryptStream As CryptoStream = New CryptoStream(fs, Transform, CryptoStreamMode.Read)
        Dim StreamReader As StreamReader = New System.IO.StreamReader(DecryptStream, New UnicodeEncoding())
        Return StreamReader
    End Function
    ''' <summary>
    ''' Decrypts in memory. FlushFinalBlock processes the last block and removes its padding before
    ''' the plaintext length is read.
    ''' </summary>
    Public Function Decrypt(ByVal Stream() As Byte) As String
        Dim Transform As ICryptoTransform = New DESCryptoServiceProvider().CreateDecryptor(Me.CryptoKey, Me.InitVector)
        Dim MemoryStream As MemoryStream = New MemoryStream
        Dim DecryptStream As CryptoStream = New CryptoStream(MemoryStream, Transform, CryptoStreamMode.Write)
        DecryptStream.Write(Stream, 0, Stream.Length)
        DecryptStream.FlushFinalBlock()
        Dim Result As String
        ' A nonzero length counts as True; an empty plaintext gives String.Empty instead of going
        ' through BytesToText.
        If MemoryStream.Length Then
            Result = Crypt.BytesToText(MemoryStream.ToArray)
        Else
            Result = String.Empty
        End If
        DecryptStream.Close()
        Return Result
    End Function
    ''' <summary>
    ''' Decrypts the whole source by passing its full length.
    ''' </summary>
    Public Function Decrypt(ByVal SourceFile As Data.File, ByVal TargetFile As Data.File) As Boolean
        Return Me.Decrypt(SourceFile, TargetFile, CLng(SourceFile.Length))
    End Function
    ''' <summary>
    ''' Decrypts a Data.File chunk by chunk into TargetFile. Length is narrowed to the Integer L,
    ''' and chunk sizes follow the same size table as Encrypt.
    ''' </summary>
    Public Function Decrypt(ByVal SourceFile As Data.File, ByVal TargetFile As Data.File, ByVal Length As Long) As Boolean
        Try
            Me.LastEx = Nothing
            Dim Transform As ICryptoTransform = New DESCryptoServiceProvider().CreateDecryptor(Me.CryptoKey, Me.InitVector)
            Dim Fs As FileStream = New FileStream(TargetFile.LongName, FileMode.Create, FileAccess.Write)
            Dim CS As CryptoStream = New CryptoStream(Fs, Transform, CryptoStreamMode.Write)
            Dim L As Integer = Length
            Dim BufferLength As Integer = &H400 '1024
            Select Case L
                Case Is < &H100000
                Case Is < &HA00000 : BufferLength = &H80000  '512K
                Case Is < &H6400000 : BufferLength = &H500000   '5M
                Case Is < &H40000000 : BufferLength = &HA00000  '10M
                Case Else : BufferLength = &HA00000
            End Select
            Dim Count As Integer = (L - 1) \ BufferLength
            Dim ReadLength As Integer = 0
            For i As Integer = 0 To Count
                Dim Bytes() As Byte = SourceFile.GetBinary(BufferLength)
                ' On the final chunk, if the buffer is longer than the bytes still owed, the array
                ' is cut to the remainder so nothing past Length reaches the decryptor. With L at
                ' 3000 and 1024-byte chunks, the third pass has ReadLength 2048 and keeps 952
                ' bytes.
                If (i = Count AndAlso BufferLength > (L - ReadLength)) Then
                    ReDim Preserve Bytes(L - ReadLength - 1)
                End If
                ReadLength += Bytes.Length
                CS.Write(Bytes, 0, Bytes.Length)
                If Me.IsDoProgressEvents Then RaiseEvent Progressed(Me, New ProgressStateEventArgs(i, Count))
            Next
            SourceFile.GetBinaryEnd()
            ' The final block must be flushed before closing so that its padding is processed.
            CS.FlushFinalBlock()
            CS.Close()
            Return True
        Catch ex As Exception
            ' The failure is kept in LastEx, and the function returns the Boolean default False.
            Me.LastEx = ex
        End Try
    End Function
    ''' <summary>
    ''' Key-derivation hashes. Every HashBytes overload ends in Unite and so returns eight bytes.
    ''' </summary>
    Public Class Hash
        ''' <summary>
        ''' Strings are hashed as their UTF-16 bytes.
        ''' </summary>
        Friend Shared Function HashBytes(ByVal Stream As String) As Byte()
            Return Hash.ComputeHash(Crypt.TextToUniBytes(Stream))
        End Function
        Friend Shared Function HashBytes(ByVal Bytes() As Byte) As Byte()
            Return Hash.ComputeHash(Bytes)
        End Function
        Friend Shared Function HashBytes(ByVal Bytes() As Byte, ByVal Salt() As Byte) As Byte()
            Return Hash.ComputeHash(Bytes, Salt)
        End Function
        ''' <summary>
        ''' With AsText the result is BitConverter's dash-separated hex; otherwise the eight bytes
        ''' go through BytesToText.
        ''' </summary>
        Friend Shared Function HashCode(ByVal Bytes() As Byte, Optional ByVal AsText As Boolean = False) As String
            If AsText Then Return BitConverter.ToString(Hash.HashBytes(Bytes)) Else Return Crypt.BytesToText(Hash.HashBytes(Bytes))
        End Function
        Friend Shared Function HashCode(ByVal Stream As String, Optional ByVal AsText As Boolean = False) As String
            If AsText Then Return BitConverter.ToString(Hash.HashBytes(Stream)) Else Return Crypt.BytesToText(Hash.HashBytes(Stream))
        End Function
        ''' <summary>
        ''' Appends "?" before hashing and returns dashed hex, which is 23 characters for the
        ''' eight-byte hash.
        ''' </summary>
        Public Shared Function GetHashCode(ByVal Stream As String) As String
            Return Hash.HashCode(Stream & "?", True)
        End Function
        ''' <summary>
        ''' Unsalted hashing takes the MD5 digest and feeds it as both value and salt to the salted
        ''' overload.
        ''' </summary>
        Private Shared Function ComputeHash(ByVal Bytes() As Byte) As Byte()
            Dim CryptoTransformMD5 As New MD5CryptoServiceProvider
            Dim MD5 As Byte() = CryptoTransformMD5.ComputeHash(Bytes)
            Return Hash.ComputeHash(MD5, MD5)
        End Function
        ''' <summary>
        ''' Combines the MD5 of the bytes with the SHA-1 of the salt through Unite, which reads only
        ''' the first eight bytes of each.
        ''' </summary>
        Private Shared Function ComputeHash(ByVal Bytes() As Byte, ByVal Salt() As Byte) As Byte()
            Dim CryptoTransformMD5 As New MD5CryptoServiceProvider
            Dim CryptoTransformSHA1 As New SHA1CryptoServiceProvider
            Dim MD5 As Byte() = CryptoTransformMD5.ComputeHash(Bytes)
            Salt = CryptoTransformSHA1.ComputeHash(Salt)
            Return Hash.Unite(MD5, Salt)
        End Function
        ''' <summary>
        ''' Maps each hash byte to one character from '1'-'9' or '@'-'Z' and stops once Length
        ''' characters are collected. With only eight bytes the result never exceeds eight
        ''' characters, and a Length of zero or above eight returns all eight.
        ''' </summary>
        Public Shared Function AuthHash(ByVal Stream As String, ByVal Length As Integer) As String
            Dim Result As String = ""
            Dim Bytes() As Byte = Hash.HashBytes(Stream & ChrW(0))
            For i As Integer = 0 To Bytes.Length - 1
                Dim B As Byte = Bytes(i)
                Dim End_ As Boolean = False
                Do
                    Select Case B
                        Case 49 To 57, 64 To 90 : Result &= Chr(B) : End_ = True
                    End Select
                    ' A byte outside the accepted ranges steps by 26 modulo 255 until it lands in
                    ' one. For example, 0 goes to 26 and then 52, which is '4'; 100 passes 126,
                    ' 152, 178, 204, 230 and 1, then 27, and lands on 53, which is '5'.
                    If Not End_ Then B = (B + 26) Mod &HFF
                Loop Until End_
                If Result.Length = Length Then Exit For
            Next
            Return Result
        End Function
        ''' <summary>
        ''' Adds the two hashes byte by byte, subtracting 255 whenever a sum exceeds 255, so 200 +
        ''' 100 gives 45 and every value fits a byte. The total of these sums modulo 255 then
        ''' replaces the first byte.
        ''' </summary>
        Private Shared Function Unite(ByVal Hash1() As Byte, ByVal Hash2() As Byte) As Byte()
            Dim R(7) As Byte
            Dim Sum As Integer
            For i As Integer = 0 To 7
                Dim B As Integer = Val(Hash1(i)) + Val(Hash2(i))
                If B > &HFF Then B -= &HFF
                Sum += B
                R(i) = B
            Next
            R(0) = Sum Mod &HFF
            Return R
        End Function
        ''' <summary>
        ''' Compares only the first Hash1.Length bytes. Hash2 must be at least that long, and any
        ''' extra bytes in it are ignored.
        ''' </summary>
        Public Shared Function CompareHashes(ByVal Hash1() As Byte, ByVal Hash2() As Byte) As Boolean
            For i As Integer = 0 To Hash1.Length - 1
                If Hash1(i) <> Hash2(i) Then Return False
            Next
            Return True
        End Function
    End Class
End Class
End Namespace
