Namespace cc.NorlaRix.Remoting.Mail

    ''' <summary>
    ''' Reads the mails of one account from a POP3 server (RFC 1939: USER/PASS, STAT, RETR, QUIT).
    ''' Each GetEmails logs in, reads every mail (leaving them on the server) and logs out again.
    ''' A reply "-ERR" (e.g. a wrong password) raises a Pop3Exception with the server's text.
    ''' </summary>
    Public Class Pop3Client

        Public ReadOnly MailServer As String
        Public ReadOnly Port As Integer
        Public ReadOnly IsSSL As Boolean
        Public ReadOnly Username As String
        Friend mPassword As String

        Private mTcpClient As System.Net.Sockets.TcpClient
        Private mStream As IO.Stream

        ''' <summary>Every command sent (the password left out) and every reply line.</summary>
        Public Event Trace As TraceHandler

        Public Sub New(ByVal MailServer As String, ByVal Port As Integer, ByVal IsSSL As Boolean, ByVal Username As String, ByVal Password As String)
            Me.MailServer = MailServer
            Me.Port = Port
            Me.IsSSL = IsSSL
            Me.Username = Username
            mPassword = Password
        End Sub

        Public Function GetEmails() As EmailCollection
            Dim Emails As New EmailCollection
            Try
                Connect()
                Dim Count As Integer = CInt(Command("STAT").Split(" "c)(1))
                For Number As Integer = 1 To Count
                    Command("RETR " & Number)
                    Emails.Add(ToEmail(MimeKit.MimeMessage.Load(ReadMessage())))
                Next
            Finally
                Disconnect()
            End Try
            Return Emails
        End Function

        ''' <summary>Logs out (QUIT) and closes the connection, if one is open.</summary>
        Public Sub Disconnect()
            If mStream Is Nothing Then Exit Sub
            Try
                Command("QUIT")
            Catch ex As Exception
            End Try
            mStream.Close()
            mTcpClient.Close()
            mStream = Nothing
        End Sub

        Private Sub Connect()
            mTcpClient = New System.Net.Sockets.TcpClient(MailServer, Port)
            mStream = mTcpClient.GetStream
            If IsSSL Then
                ' The certificate is checked as ServicePointManager has it checked for the framework's clients.
                Dim Ssl As New System.Net.Security.SslStream(mStream, False, System.Net.ServicePointManager.ServerCertificateValidationCallback)
                Ssl.AuthenticateAsClient(MailServer)
                mStream = Ssl
            End If
            mStream = New IO.BufferedStream(mStream)
            Reply()
            Command("USER " & Username)
            Command("PASS " & mPassword)
        End Sub

        Private Function Command(ByVal Text As String) As String
            RaiseEvent Trace(If(Text.StartsWith("PASS "), "PASS ****", Text))
            Dim Bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(Text & vbCrLf)
            mStream.Write(Bytes, 0, Bytes.Length)
            mStream.Flush()
            Return Reply()
        End Function

        Private Function Reply() As String
            Dim Line As String = System.Text.Encoding.UTF8.GetString(ReadLine).TrimEnd(ControlChars.Cr, ControlChars.Lf)
            RaiseEvent Trace(Line)
            If Not Line.StartsWith("+OK") Then Throw New Pop3Exception(Line)
            Return Line
        End Function

        ''' <summary>The lines up to the closing "." with the leading dot of dot-stuffed lines taken off.</summary>
        Private Function ReadMessage() As IO.MemoryStream
            Dim Message As New IO.MemoryStream
            Do
                Dim Line As Byte() = ReadLine()
                If Line.Length = 0 Then Throw New Pop3Exception("Connection closed by " & MailServer)
                If System.Text.Encoding.ASCII.GetString(Line).TrimEnd(ControlChars.Cr, ControlChars.Lf) = "." Then Exit Do
                Dim Start As Integer = If(Line(0) = AscW("."c), 1, 0)
                Message.Write(Line, Start, Line.Length - Start)
            Loop
            Message.Position = 0
            Return Message
        End Function

        ''' <summary>One line with its line end; empty when the connection is closed.</summary>
        Private Function ReadLine() As Byte()
            Dim Line As New IO.MemoryStream
            Do
                Dim B As Integer = mStream.ReadByte
                If B < 0 Then Exit Do
                Line.WriteByte(CByte(B))
                If B = 10 Then Exit Do
            Loop
            Return Line.ToArray
        End Function

        ''' <summary>The sender, subject, text (or else HTML) body and attachments of a mail.</summary>
        Private Shared Function ToEmail(ByVal Message As MimeKit.MimeMessage) As Email
            Dim Email As New Email
            Dim From As MimeKit.MailboxAddress = Message.From.Mailboxes.FirstOrDefault
            If From IsNot Nothing Then Email.From = New System.Net.Mail.MailAddress(From.Address, From.Name)
            Email.Subject = Message.Subject
            Email.Body = Message.TextBody
            If Email.Body Is Nothing AndAlso Message.HtmlBody IsNot Nothing Then
                Email.Body = Message.HtmlBody
                Email.IsBodyHtml = True
            End If
            For Each Part As MimeKit.MimePart In Message.Attachments.OfType(Of MimeKit.MimePart)()
                Dim Content As New IO.MemoryStream
                Part.Content.DecodeTo(Content)
                Content.Position = 0
                Email.Attachments.Add(New System.Net.Mail.Attachment(Content, Part.FileName, Part.ContentType.MimeType))
            Next
            Return Email
        End Function

    End Class

    ''' <summary>
    ''' The POP3 clients that a MailMaster holds; Added tells of each one added.
    ''' </summary>
    Public Class Pop3ClientCollection
        Inherits System.Collections.ObjectModel.Collection(Of Pop3Client)

        Public Event Added(ByVal sender As Object, ByVal e As Pop3ClientCollectionEventArgs)

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Pop3Client)
            MyBase.InsertItem(index, item)
            RaiseEvent Added(Me, New Pop3ClientCollectionEventArgs(item))
        End Sub
    End Class

    Public Class Pop3ClientCollectionEventArgs
        Inherits EventArgs

        Public ReadOnly Pop3Client As Pop3Client

        Public Sub New(ByVal Pop3Client As Pop3Client)
            Me.Pop3Client = Pop3Client
        End Sub
    End Class

End Namespace
