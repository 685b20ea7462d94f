' Exchanges XML files with a remote server through one lazily created web client. Data boxes are
' uploaded as UTF-8 XML under a per-user file name, and a base box is read back from a file named
' after the license code. Server listings are synchronised into a local directory by downloading
' only the files whose length or time differ. The client is built on first use of the WebClient
' property and reused for every later call, and authentication is offered as a yes/no check.
Imports System.Text.Json

Namespace AI
    Public Class AIWebClient
        ''' <summary>
        ''' The server address comes from application settings, and the same value is given to both
        ''' the client and its proxy.
        ''' </summary>
        Private Url As String = My.Settings.NorlaRix_AI_Exchanger
        Private UserId As String = "YOUR_USER_ID"
        Private AppId As String = "YOUR_APP_ID"
        Private ContextId As String = "AIMaster"

        Friend ReadOnly Property WebClient As Remoting.Web.WebClient(Of Remoting.JALMETO.Update.WebFileId, Remoting.JALMETO.Update.WebFile)
            Get
                ' Created once on first access; later calls get the same instance.
                If mWebClient Is Nothing Then
                    mWebClient = New Remoting.Web.WebClient(Of Remoting.JALMETO.Update.WebFileId, Remoting.JALMETO.Update.WebFile)(Url, AppId, UserId)
                    mWebClient.AssignProxy(New Remoting.JALMETO.Update.NorlaRixJALMETOUpdate With {.Url = Url})
                End If
                Return mWebClient
            End Get
        End Property
        Private mWebClient As Remoting.Web.WebClient(Of Remoting.JALMETO.Update.WebFileId, Remoting.JALMETO.Update.WebFile)

        Friend Function GetUserFileName(LicenseCode As String) As String
            ' The joined license code and user name are cleaned before ".Xml" is appended, so
            ' cleaning never alters the extension.
            Return [Get].CleanFileName(LicenseCode & "+" & My.AIMaster.CleanUserName) & ".Xml"
        End Function

        Function SendBox(ServerDir As String, LicenseCode As String, Box As Data.DataBox) As Boolean
            ' The declaration is plain text prefixed to the serialized document, so the uploaded
            ' string always starts with it.
            Dim str1 As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>"
            Dim str2 As String = Box.XmlDocument.OuterXml
            Dim utf8 As New System.Text.UTF8Encoding(False)
            Dim utf8_Bytes() As Byte = utf8.GetBytes(str2)
            ' Encoding and then decoding with UTF-8 gives back the same text, except that unpaired
            ' surrogates become replacement characters.
            Dim value As String = utf8.GetString(utf8_Bytes)

            Return WebClient.SendFile(ServerDir, GetUserFileName(LicenseCode), str1 & value)
        End Function

        Function GetBaseBox(ServerDirName As String, LicenseCode As String) As Data.DataBox
            Dim result As Data.DataBox = Nothing

            ' Reads the file named after the license code alone, whereas uploads use the per-user
            ' name.
            Dim Filename As String = LicenseCode & ".Xml"

            Dim VFile As Remoting.JALMETO.Update.WebFile

            ' Nothing comes back only when the server returns no file.
            VFile = My.AIMaster.AIWebClient.WebClient.GetWebFile(ServerDirName, Filename)

            If VFile IsNot Nothing Then
                result = New Data.DataBox("Base")
                ' The content is decoded as UTF-16 little-endian.
                Dim Encoding As New System.Text.UnicodeEncoding
                Dim str As String = Encoding.GetString(VFile.Content)
                ' Anything before the first "<" is dropped. When the text starts with "<" (index
                ' 0) or contains none (-1), it is kept as is.
                Dim lt As Integer = str.IndexOf("<")
                If lt > 0 Then
                    str = str.Substring(lt)
                End If
                ' A parse failure is ignored, so the caller still gets a DataBox named "Base"
                ' rather than Nothing.
                Try
                    result.FromXml(str)
                Catch ex As Exception
                End Try
            End If

            Return result
        End Function

        Public Function GetBaseFile(LicenseCode As String) As Data.File
            Dim Filename As String = LicenseCode & ".Xml"
            ' Searches the server "Codes" folder using the file name as the filter and syncs the
            ' match into the settings directory. Returns Nothing when the server lists no match.
            Return GetFile("Codes", Filename, My.AIMaster.Dirs.SettingsDir)
        End Function

        Public Function SendBaseFile(LicenseCode As String) As Boolean
            Dim Filename As String = LicenseCode & ".Xml"

            Dim F As Data.File = My.AIMaster.Dirs.SettingsDir.File(Filename)

            ' Uploads the local copy of the same file, the counterpart of GetBaseFile.
            Return WebClient.SendFile("Codes", F)
        End Function

        ''' <summary>
        ''' Performs the same upload as SendBox to the same per-user file name, so for a given
        ''' directory both write the same server path.
        ''' </summary>
        Friend Function SendPaymentBox(ServerDir As String, LicenseCode As String, Box As Data.DataBox) As Boolean
            Dim str1 As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>"
            Dim str2 As String = Box.XmlDocument.OuterXml
            Dim utf8 As New System.Text.UTF8Encoding(False)
            Dim utf8_Bytes() As Byte = utf8.GetBytes(str2)
            Dim value As String = utf8.GetString(utf8_Bytes)

            Return WebClient.SendFile(ServerDir, GetUserFileName(LicenseCode), str1 & value)
        End Function

        Friend Function GetFile(ServerDirName As String, FileName As String, toDir As Data.Dir) As Data.File
            Dim Files As Data.Files = GetFiles(ServerDirName, toDir, FileName)

            ' When the filter matches several files, only the first listed one is returned.
            If Has.Items(Files) Then
                Return Files.Item(0)
            Else
                Return Nothing
            End If
        End Function

        Friend Function GetFiles(ServerDirName As String, toDir As Data.Dir, FilterText As String) As Data.Files
            Dim result As New Data.Files

            Dim Files As Remoting.JALMETO.Update.WebFileId() = My.AIMaster.AIWebClient.WebClient.GetContent(ServerDirName, FilterText)

            If Has.Items(Files) Then
                For Each WebFileId As Remoting.JALMETO.Update.WebFileId In Files

                    Dim F As Data.File = toDir.File(WebFileId.Id)

                    ' A local file whose length and time already match the listing is kept;
                    ' otherwise it is downloaded. For example, if two files are listed and one
                    ' already matches locally, only the other is fetched, and both are returned.
                    If Not F.Verify(WebFileId.Length, WebFileId.Time) Then
                        F = My.AIMaster.AIWebClient.WebClient.GetFile(ServerDirName, WebFileId, toDir)
                    End If

                    ' Files that could not be obtained are left out, so the result can be shorter
                    ' than the server listing.
                    If F IsNot Nothing AndAlso F.Exists Then
                        result.Add(F)
                    End If
                Next
            End If

            Return result
        End Function

        Public Function IsAuthenticated() As Boolean
            Dim result As Boolean
            Try
                result = WebClient.Authenticate()
            Catch ex As Exception
                Call [Do].Msg(ex)
                Return False
            End Try

            Return result
        End Function
    End Class

End Namespace
