Imports cc.NorlaRix.Remoting.Mail

''' <summary>
''' 012 mail: send a mail over SMTP (mailsend server port user password from to subject body [file]),
''' list the mails of a POP3 account (mailread server port user password) and open a prepared mail in
''' the user's mail program (mailopen to subject body [file]).
''' </summary>
Module RemotingMailExample

    Function Send(Args As String()) As Integer
        If Args.Length < 8 Then
            Console.WriteLine("usage: mailsend server port user password from to subject body [file]")
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim Master As New MailMaster(Args(0), Args(2), Args(3))
        Master.SmtpClient.Port = CInt(Args(1))
        Dim Sent As Boolean
        If Args.Length > 8 Then
            Sent = Master.Send(Args(4), Args(5), Args(6), Args(7), New cc.NorlaRix.Data.File(System.IO.Path.GetFullPath(Args(8))))
        Else
            Sent = Master.Send(Args(4), Args(5), Args(6), Args(7))
        End If
        Console.WriteLine(If(Sent, "sent", "not sent"))
        Return If(Sent, 0, 1)
    End Function

    Function Read(Args As String()) As Integer
        If Args.Length < 4 Then
            Console.WriteLine("usage: mailread server port user password")
            Return 1
        End If
        Dim Master As New MailMaster(Args(0), Args(2), Args(3))
        Master.Pop3Clients.Add(New Pop3Client(Args(0), CInt(Args(1)), False, Args(2), Args(3)))
        Try
            For Each Mail As Email In Master.GetEmails
                Console.WriteLine(Mail.From.ToString & " | " & Mail.Subject & " | " & Mail.Body.Trim &
                                  String.Concat(Mail.Attachments.Select(Function(a) " | attachment " & a.Name)))
            Next
        Catch ex As Pop3Exception
            Console.WriteLine("refused: " & ex.Message)
            Return 1
        Finally
            Master.Dispose()
        End Try
        Return 0
    End Function

    Function Open(Args As String()) As Integer
        If Args.Length < 3 Then
            Console.WriteLine("usage: mailopen to subject body [file]")
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim Attachment As cc.NorlaRix.Data.File = If(Args.Length > 3, New cc.NorlaRix.Data.File(System.IO.Path.GetFullPath(Args(3))), Nothing)
        cc.NorlaRix.Remoting.Master.MailMaster.OpenStandardEmail(Args(0), Args(1), Args(2), Attachment)
        Return 0
    End Function

End Module
