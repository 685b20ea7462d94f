Imports System.Net.Mail
Imports cc.NorlaRix.Net
Imports cc.NorlaRix.Remoting.Mail

''' <summary>
''' 012 mail: sending over the local SMTP server and reading back over its POP3 server (tools/servers.sh,
''' which check.sh starts), and opening a prepared mail through the MAPI stand-in (xdg-open).
''' </summary>
Public Class Mail012Tests

    ' The settings a caller gives: the local servers of tools/servers.sh (any user, this password).
    Const Host As String = "127.0.0.1"
    Const SmtpPort As Integer = 2525
    Const Pop3Port As Integer = 1110
    Const Pop3sPort As Integer = 1995
    Const Password As String = "test123"

    Public Sub New()
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
    End Sub

    ''' <summary>A fresh mailbox: mail to &lt;name&gt;@localhost is read as POP3 user &lt;name&gt;.</summary>
    Private Shared Function NewUser() As String
        Return "u" & Guid.NewGuid.ToString("N").Substring(0, 10)
    End Function

    ''' <summary>The mails of User, read as a MailMaster of its server and account reads them.</summary>
    Private Shared Function Read(User As String, Optional Port As Integer = Pop3Port, Optional IsSSL As Boolean = False) As EmailCollection
        Dim Master As New MailMaster(Host, User, Password)
        Master.Pop3Clients.Add(New Pop3Client(Host, Port, IsSSL, User, Password))
        Try
            Return Master.GetEmails
        Finally
            Master.Dispose()
        End Try
    End Function

    <Fact>
    Sub MailMasterSendsItsQueueOverSmtp()
        Dim User = NewUser()
        Dim Master As New MailMaster(Host, User, Password)
        Master.SmtpClient.Port = SmtpPort
        Master.EmailFrom(New MailAddress("sender@localhost", "Sender"), New MailAddress(User & "@localhost"), "First", "one")
        Master.EmailFrom(New MailAddress("sender@localhost", "Sender"), New MailAddress(User & "@localhost"), "Second", "two")
        Assert.Equal(2, Master.Emails.Count)

        Assert.True(Master.SendEmails)
        Assert.Empty(Master.Emails)
        Assert.Equal(2, Master.SentEmails.Count)

        Dim Mails = Read(User)
        Assert.Equal({"First", "Second"}, Mails.Select(Function(m) m.Subject).OrderBy(Function(s) s))
        Assert.All(Mails, Sub(m) Assert.Equal(("sender@localhost", "Sender"), (m.From.Address, m.From.DisplayName)))
        Assert.Equal("one", Mails.First(Function(m) m.Subject = "First").Body.TrimEnd)
    End Sub

    <Fact>
    Sub FailedSendKeepsTheMailQueued()
        Dim Master As New MailMaster(Host, NewUser(), Password)
        Dim Closed = Master.SmtpClient(Host, "x", Password)
        Closed.Port = 1
        Dim Mail = Master.EmailFrom(New MailAddress("sender@localhost"), New MailAddress("nobody@localhost"), "Lost", "")
        Assert.False(Master.Send(Closed, Mail))
        Assert.Contains(Mail, Master.Emails)
        Assert.Empty(Master.SentEmails)
    End Sub

    <Fact>
    Sub AttachmentTravelsOverSmtpAndPop3()
        Dim User = NewUser()
        Dim FileName = Path.Combine(NewTempDir("mail012"), "report.txt")
        File.WriteAllText(FileName, "Zeile 1" & vbLf & "Zeile 2 äöü", Text.Encoding.UTF8)
        Dim Master As New MailMaster(Host, User, Password)
        Master.SmtpClient.Port = SmtpPort

        Assert.True(Master.Send("sender@localhost", User & "@localhost", "Report", "See the file.", New cc.NorlaRix.Data.File(FileName)))

        Dim Mail = Assert.Single(Read(User))
        Assert.Equal("Report", Mail.Subject)
        Dim Attachment = Assert.Single(Mail.Attachments)
        Assert.Equal("report.txt", Attachment.Name)
        Dim Content As New MemoryStream
        Attachment.ContentStream.CopyTo(Content)
        Assert.Equal(File.ReadAllBytes(FileName), Content.ToArray)
    End Sub

    <Fact>
    Sub ModuleSendsToFirstAddressAndCcToTheOthers()
        Dim ToUser = NewUser(), CcUser = NewUser()
        Global.My.MailMaster.Dispose()
        Global.My.MailMaster.SetServerData(Host, ToUser, Password)
        Global.My.MailMaster.SmtpClient.Port = SmtpPort
        Dim Addresses As New EmailAddresses From {New EmailAddress(ToUser & "@localhost", "Anna"), New EmailAddress(CcUser & "@localhost")}

        Assert.True(Global.My.MailMaster.Send(New MailAddress("sender@localhost"), Addresses, "Both", "Hello"))

        Dim Sent = Assert.Single(Global.My.MailMaster.SentEmails)
        Assert.Equal({ToUser & "@localhost"}, Sent.To.Select(Function(a) a.Address))
        Assert.Equal({CcUser & "@localhost"}, Sent.CC.Select(Function(a) a.Address))
        Assert.Equal("Both", Assert.Single(Read(ToUser)).Subject)
        Assert.Equal("Both", Assert.Single(Read(CcUser)).Subject)
        Global.My.MailMaster.Dispose()
    End Sub

    <Fact>
    Sub SmtpOverTlsCarriesANonAsciiSubject()
        Dim User = NewUser()
        Dim Before = Net.ServicePointManager.ServerCertificateValidationCallback
        ' The local servers' certificate is self-signed.
        Net.ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) True
        Try
            Dim Smtp As New SMTP(Host, User, Password) With {.SmtpPort = SmtpPort, .IsSSL = True}
            Assert.True(Smtp.Send(New MailAddress("sender@localhost"), New MailAddress(User & "@localhost"), "Grüße aus Bozen – Größe ½", "Schöne Grüße"), CStr(Smtp.LastEx?.Message))

            Dim Mail = Assert.Single(Read(User, Pop3sPort, True))
            Assert.Equal("Grüße aus Bozen – Größe ½", Mail.Subject)
            Assert.Equal("Schöne Grüße", Mail.Body.TrimEnd)
        Finally
            Net.ServicePointManager.ServerCertificateValidationCallback = Before
        End Try
    End Sub

    <Fact>
    Sub WrongPasswordRaisesPop3Exception()
        Dim User = NewUser()
        Dim Master As New MailMaster(Host, User, "wrong")
        Master.Pop3Clients.Add(New Pop3Client(Host, Pop3Port, False, User, "wrong"))
        Dim Traced As New List(Of String)
        AddHandler Master.Trace, Sub(s, e) Traced.Add(e.BodyTxt)

        Dim Ex = Assert.Throws(Of Pop3Exception)(Sub() Master.GetEmails())
        Assert.StartsWith("-ERR", Ex.Message)
        Assert.Contains("PASS ****", Traced)
        Assert.DoesNotContain(Traced, Function(t) t.Contains("wrong"))
    End Sub

    ''' <summary>Runs Action with an xdg-open on the PATH that copies the mail it gets to Dir\opened.eml and ends with ExitCode.</summary>
    Private Shared Sub WithXdgOpen(Dir As String, ExitCode As Integer, Action As Action)
        Dim Script = Path.Combine(Dir, "xdg-open")
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "cp ""$1"" """ & Path.Combine(Dir, "opened.eml") & """" & vbLf & "exit " & ExitCode & vbLf)
        Process.Start("chmod", "+x """ & Script & """").WaitForExit()
        Dim OldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Dir & ":" & OldPath)
        Try
            Action()
        Finally
            Environment.SetEnvironmentVariable("PATH", OldPath)
        End Try
    End Sub

    <Fact>
    Sub OpensAPreparedMailWithItsAttachment()
        Dim Dir = NewTempDir("mail012open")
        Dim FileName = Path.Combine(Dir, "licence.xml")
        File.WriteAllText(FileName, "<licence/>")

        ' As 011's registration does it.
        WithXdgOpen(Dir, 0, Sub() cc.NorlaRix.Remoting.Master.MailMaster.OpenStandardEmail("info@vendor.example", "Registrierung", "", New cc.NorlaRix.Data.File(FileName)))

        Dim Mail = File.ReadAllText(Path.Combine(Dir, "opened.eml")).Replace(vbCr, "")
        Assert.Contains("X-Unsent: 1" & vbLf, Mail)
        Assert.Contains("To: info@vendor.example" & vbLf, Mail)
        Assert.Contains("Subject: Registrierung" & vbLf, Mail)
        Assert.Contains("filename=licence.xml", Mail)
        Assert.Contains(vbLf & vbLf & "<licence/>" & vbLf, Mail)
    End Sub

    <Fact>
    Sub ModuleOpensAMailToTheFirstAndCcToTheOthers()
        Dim Dir = NewTempDir("mail012open")
        Dim Addresses As New EmailAddresses From {New EmailAddress("anna@example.it", "Anna"), New EmailAddress("bruno@example.it"), New EmailAddress("carla@example.it") With {.Type = EmailAddressTypes.Bcc}}

        WithXdgOpen(Dir, 0, Sub() Global.My.MailMaster.OpenStandardMail(Addresses, "Offerta", "Ciao", CType(Nothing, cc.NorlaRix.Data.Files)))

        Dim Mail = File.ReadAllText(Path.Combine(Dir, "opened.eml")).Replace(vbCr, "")
        Assert.Contains("To: Anna <anna@example.it>" & vbLf, Mail)
        Assert.Contains("Cc: bruno@example.it" & vbLf, Mail)
        Assert.Contains("Bcc: carla@example.it" & vbLf, Mail)
        Assert.Contains(vbLf & vbLf & "Ciao", Mail)
    End Sub

    <Fact>
    Sub MailProgramFailureIsReportedBeforeItsMessage()
        Dim Dir = NewTempDir("mail012open")
        Dim Reported As Global.My.MailMaster.BeforeMailErrorMessageEventArgs = Nothing
        Dim Handler As Global.My.MailMaster.BeforeMailErrorMessageEventHandler = Sub(s, e)
                                                                               Reported = e
                                                                               e.Cancel = True
                                                                           End Sub
        AddHandler Global.My.MailMaster.BeforeMailErrorMessage, Handler
        Try
            WithXdgOpen(Dir, 3, Sub() Global.My.MailMaster.OpenStandardMail("anna@example.it", "Offerta", "Ciao"))
        Finally
            RemoveHandler Global.My.MailMaster.BeforeMailErrorMessage, Handler
        End Try

        Assert.NotNull(Reported)
        Assert.Equal(3, Reported.ErrCode)
    End Sub

End Class
