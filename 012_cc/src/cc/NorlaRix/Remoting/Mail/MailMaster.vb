Option Explicit On 

Imports cc.NorlaRix
Imports cc.NorlaRix.Net

Namespace cc.NorlaRix.Remoting.Mail

    ''' <summary>
    ''' Eine Klasse die alle wichtigen Funktionen zur Nutzung von Mail bereit stellt
    ''' </summary>
    ''' <remarks>Die Klasse kann zusätzlich auf login bei einem Sever über die Konstruktor Methode 'New'
    ''' realisiert werden. Damit kann der Server und der Nutzer einmalig festgelegt werde.
    ''' Das ist vor allem dann wichtig, wenn die Klasse von Eigenschaften genutzt wird die
    ''' im verbundenen Modus einmalig ausgeführt werden. z.B. Versendung von Emails</remarks>
    Public Class MailMaster

        Dim mMailServer As String
        Dim mUserName As String
        Dim mPassword As String

        Dim mPop3Client As Pop3Client

        Private WithEvents mPop3Clients As Pop3ClientCollection

        Dim mEmail As System.Net.Mail.MailMessage
        Dim mEmails As EmailsCollection
        Dim mSentEmails As EmailsCollection

        Dim mSmtpClient As System.Net.Mail.SmtpClient

#Region ":: Klassen Erzeuger und Abgänger ::"

        ''' <summary>
        ''' Creates a new MailMaster
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            Exit Sub
        End Sub

        ''' <summary>
        ''' Creates a new MailMaster here with all information for further work
        ''' </summary>
        ''' <param name="MailServer">The Mail Server SMTP name</param>
        ''' <param name="UserName">The Username for the access to the server</param>
        ''' <param name="Password">The Password you need to access a folder on the server</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal MailServer As String, ByVal UserName As String, ByVal Password As String)
            mMailServer = MailServer
            mUserName = UserName
            mPassword = Password
        End Sub

        ''' <summary>
        ''' Trace handlers are removed before disconnecting, so clients that outlive this object no
        ''' longer call TraceEvents.
        ''' </summary>
        Public Overloads Sub Dispose()
            'Wenn der POP3 Client bereits verbunden ist
            If Not mPop3Clients Is Nothing Then

                For Each Client As Pop3Client In Pop3Clients
                    RemoveHandler Client.Trace, AddressOf Me.TraceEvents
                    Client.Disconnect()
                Next Client
                Pop3Clients.Clear()

                mPop3Clients = Nothing


            End If
            ' Pending and sent mails are both disposed here. Callers must not use any mail from
            ' these lists afterwards.
            If Not mEmails Is Nothing Then
                For Each Email As System.Net.Mail.MailMessage In Emails
                    Email.Dispose()
                Next

                Emails.Clear()
                mEmails = Nothing
            End If

            If Not mSentEmails Is Nothing Then
                For Each Email As System.Net.Mail.MailMessage In SentEmails
                    Email.Dispose()
                Next

                SentEmails.Clear()
                mSentEmails = Nothing
            End If

            mEmail = Nothing
            mPop3Client = Nothing
            mSmtpClient = Nothing
        End Sub

#End Region

#Region ":: Pop3Client ::"
        Public ReadOnly Property Pop3Client() As Pop3Client
            Get
                ' The client from the constructor's server and user is looked up once and then
                ' cached.
                If mPop3Client Is Nothing Then mPop3Client = Pop3Client(mMailServer, mUserName, mPassword)
                Return mPop3Client
            End Get
        End Property

        ''' <summary>
        ''' An existing client is reused when both server and user name match. Its password is then
        ''' overwritten with the one given here.
        ''' </summary>
        Public ReadOnly Property Pop3Client(ByVal MailServer As String, ByVal UserName As String, ByVal Password As String) As Pop3Client
            Get
                For Each avClient As Pop3Client In Pop3Clients
                    If avClient.MailServer = MailServer AndAlso avClient.Username = UserName Then
                        avClient.mPassword = Password
                        Return avClient
                    End If
                Next avClient

                ' New clients use the standard POP3 port 110.
                Dim newClient As Pop3Client = New Pop3Client(MailServer, 110, False, UserName, Password)
                ' Adding the client raises Added, which hooks its Trace event to this class.
                Pop3Clients.Add(newClient)
                Return newClient
            End Get
        End Property

        Public ReadOnly Property Pop3Clients() As Pop3ClientCollection
            Get
                If mPop3Clients Is Nothing Then mPop3Clients = New Pop3ClientCollection
                Return mPop3Clients
            End Get
        End Property

        Public Function GetEmails() As EmailCollection
            Return Pop3Client.GetEmails
        End Function

        ''' <summary>
        ''' This is the only place Trace handlers are attached. It covers every client added through
        ''' Pop3Clients.
        ''' </summary>
        Private Sub mPop3Clients_Added(ByVal sender As Object, ByVal e As Pop3ClientCollectionEventArgs) Handles mPop3Clients.Added
            AddHandler e.Pop3Client.Trace, AddressOf TraceEvents
        End Sub
#End Region

#Region ":: Email ::"

        Public Property Email() As System.Net.Mail.MailMessage
            Get
                ' Reading Email creates a new empty mail on first access and queues it in Emails.
                If mEmail Is Nothing Then
                    mEmail = New System.Net.Mail.MailMessage
                    Emails.Add(mEmail)
                End If
                Return mEmail
            End Get
            Set(ByVal value As System.Net.Mail.MailMessage)
                ' Assigning the current mail again returns early, so it is not removed from and
                ' re-added to Emails.
                If value Is mEmail Then Exit Property
                ' The replaced mail is taken off the pending list but not disposed.
                If Not IsNothing(mEmail) Then
                    If Emails.Contains(mEmail) Then
                        Emails.Remove(mEmail)
                    End If
                End If
                mEmail = value
                If Not IsNothing(value) Then
                    Emails.Add(mEmail)
                End If

            End Set
        End Property

        Public ReadOnly Property Emails() As EmailsCollection
            Get
                If mEmails Is Nothing Then mEmails = New EmailsCollection
                Return mEmails
            End Get
        End Property

        Public ReadOnly Property SentEmails() As EmailsCollection
            Get
                If mSentEmails Is Nothing Then mSentEmails = New EmailsCollection
                Return mSentEmails
            End Get
        End Property


        ''' <summary>
        ''' Sets the Values for an email
        ''' </summary>
        ''' <param name="From"></param>
        ''' <param name="To"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EmailFrom(ByVal From As System.Net.Mail.MailAddress, _
                                  ByVal [To] As System.Net.Mail.MailAddress) As System.Net.Mail.MailMessage
            Return EmailFrom(From, [To], "", "")

        End Function

        ''' <summary>
        ''' Sets the Values for an email
        ''' </summary>
        ''' <param name="From"></param>
        ''' <param name="To"></param> 
        ''' <param name="Subject"></param> 
        ''' <param name="Body"></param> 
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EmailFrom(ByVal From As System.Net.Mail.MailAddress, _
                                  ByVal [To] As System.Net.Mail.MailAddress, _
                                    ByVal Subject As String, _
                                    ByVal Body As String) As System.Net.Mail.MailMessage


            ' Every mail built here is plain text in ISO-8859-1. It is also queued in Emails, so
            ' SendEmails will pick it up if it is not sent directly.
            Dim mailer As New System.Net.Mail.MailMessage(From, [To])
            mailer.IsBodyHtml = False
            mailer.BodyEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
            mailer.Subject = Subject
            mailer.Body = Body
            Emails.Add(mailer)
            Return mailer


        End Function

        Public Function Send(ByVal Email As System.Net.Mail.MailMessage) As Boolean
            Return Send(SmtpClient, Email)
        End Function
        ''' <summary>
        ''' Any exception from the SMTP client makes this return False, the function's default
        ''' value. The mail then stays in Emails.
        ''' </summary>
        Public Function Send(ByVal SmtpClient As System.Net.Mail.SmtpClient, ByVal Email As System.Net.Mail.MailMessage) As Boolean
            Try
                SmtpClient.Send(Email)

                ' On success the mail moves from the pending list to SentEmails, and it is never
                ' added there twice.
                If Emails.Contains(Email) Then Emails.Remove(Email)
                If Not SentEmails.Contains(Email) Then SentEmails.Add(Email)

                Return True
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' The mail is queued by EmailFrom before sending. If sending fails, it remains in Emails.
        ''' </summary>
        Public Function Send(ByVal From As String, ByVal [To] As String, ByVal Subject As String, ByVal Body As String) As Boolean
            Dim mailer As System.Net.Mail.MailMessage
            mailer = EmailFrom(New System.Net.Mail.MailAddress(From), New System.Net.Mail.MailAddress([To]), Subject, Body)
            Return Send(mailer)


        End Function
        Public Function Send(ByVal From As System.Net.Mail.MailAddress, ByVal [To] As System.Net.Mail.MailAddress, ByVal Subject As String, ByVal Body As String) As Boolean
            Dim mailer As System.Net.Mail.MailMessage
            mailer = EmailFrom(From, [To], Subject, Body)
            Return Send(mailer)


        End Function

        Public Function Send(ByVal From As String, ByVal [To] As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment As cc.NorlaRix.Data.File) As Boolean
            Dim FromAddress As New System.Net.Mail.MailAddress(From)
            Dim ToAddress As New System.Net.Mail.MailAddress([To])
            Dim file As New System.Net.Mail.Attachment(Attachment.LongName)
            Dim Mailer As System.Net.Mail.MailMessage = EmailFrom(FromAddress, ToAddress, Subject, Body)

            Mailer.Attachments.Add(file)

            If Not Send(Mailer) Then Return False
            ' A sent message releases its file; a queued one keeps it for SendEmails.
            file.Dispose()
            Return True
        End Function

        Public Function SendEmails() As Boolean

            Return SendEmails(Me.SmtpClient)
        End Function

        Public Function SendEmails(ByVal SmptClient As System.Net.Mail.SmtpClient) As Boolean
            Dim Result As Boolean = True
            Dim Index As Integer = 0
            ' A successful Send removes the mail from Emails, so the next mail moves to the same
            ' index. Only a failure advances Index. This lets the loop end with just the failed
            ' mails left in Emails.
            While Emails.Count > Index
                Dim Email As System.Net.Mail.MailMessage = Emails(Index)
                If Not Send(SmptClient, Email) Then
                    Result = False
                    Index += 1
                End If
            End While
            Return Result
        End Function

#End Region

        ''' <summary>
        ''' Built once from the constructor's server and credentials, then reused. It always
        ''' delivers over the network.
        ''' </summary>
        Public ReadOnly Property SmtpClient() As System.Net.Mail.SmtpClient
            Get
                If mSmtpClient Is Nothing Then
                    mSmtpClient = New System.Net.Mail.SmtpClient(mMailServer)
                    mSmtpClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword)
                    mSmtpClient.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
                End If

                Return mSmtpClient

            End Get
        End Property

        ''' <summary>
        ''' Returns a new, uncached client on every call.
        ''' </summary>
        Public ReadOnly Property SmtpClient(ByVal MailServer As String, ByVal UserName As String, ByVal Password As String) As System.Net.Mail.SmtpClient
            Get
                Dim Client As New System.Net.Mail.SmtpClient(MailServer)
                Client.Credentials = New System.Net.NetworkCredential(UserName, Password)
                Client.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
                Return Client

            End Get
        End Property

#Region ":: Event Handler ::"
        ''' <summary>
        ''' Trace Events are acurred for Errors or Infos about Mail
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event Trace(ByVal sender As Object, ByVal e As MailEventArgs)


        Private Sub TraceEvents(ByVal Text As String)
            RaiseEvent Trace(Me, New MailEventArgs With {.BodyTxt = Text})
        End Sub
#End Region

        ''' <summary>
        ''' Opens a standard Email with the users mail client
        ''' </summary>
        ''' <param name="ToAddress"></param>
        ''' <param name="Subject"></param>
        ''' <param name="Body"></param>
        ''' <remarks></remarks>
        Public Sub OpenStandardEmail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String)
            OpenStandardMail(ToAddress, Subject, Body)
        End Sub

        ''' <summary>
        ''' Opens a standard Email with the users mail client
        ''' </summary>
        ''' <param name="ToAddress"></param>
        ''' <param name="Subject"></param>
        ''' <param name="Body"></param>
        ''' <remarks></remarks>
        Public Shared Sub OpenStandardMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String)

            ' An empty Files collection is passed, so the Mailer temp folder is still cleared.
            OpenStandardMail(ToAddress, Subject, Body, New cc.NorlaRix.Data.Files)

        End Sub

        ''' <summary>
        ''' Opens a standard Email with the users mail client
        ''' </summary>
        ''' <param name="ToAddress"></param>
        ''' <param name="Subject"></param>
        ''' <param name="Body"></param>
        ''' <remarks></remarks>
        Public Sub OpenStandardEmail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment As cc.NorlaRix.Data.File)


            OpenStandardMail(ToAddress, Subject, Body, Attachment)


        End Sub

        ''' <summary>
        ''' Opens a standard Email with the users mail client
        ''' </summary>
        ''' <param name="ToAddress"></param>
        ''' <param name="Subject"></param>
        ''' <param name="Body"></param>
        ''' <remarks></remarks>
        Public Sub OpenStandardEmail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachments As cc.NorlaRix.Data.Files)


            OpenStandardMail(ToAddress, Subject, Body, Attachments)


        End Sub

        ''' <summary>
        ''' Opens a standard Email with the users mail client
        ''' </summary>
        ''' <param name="Attachment"></param>
        ''' <remarks></remarks>
        Public Sub OpenStandardEmail(ByVal Attachment As cc.NorlaRix.Data.File)


            OpenStandardMail("", "", "", Attachment)


        End Sub


        ''' <summary>
        ''' Opens a standard Email with the users mail client
        ''' </summary>
        ''' <param name="ToAddress"></param>
        ''' <param name="Subject"></param>
        ''' <param name="Body"></param>
        ''' <remarks></remarks>
        Public Shared Sub OpenStandardMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment As cc.NorlaRix.Data.File)

            ' A Nothing attachment becomes a Nothing collection, so no attachment work is done.
            Dim Attachments As cc.NorlaRix.Data.Files = Nothing

            If Not Attachment Is Nothing Then
                Attachments = New cc.NorlaRix.Data.Files
                Attachments.Add(Attachment)
            End If

            OpenStandardMail(ToAddress, Subject, Body, Attachments)

        End Sub

        ''' <summary>
        ''' Opens a standard Email with the users mail client
        ''' </summary>        
        ''' <param name="Attachment"></param>
        ''' <remarks></remarks>
        Public Shared Sub OpenStandardMail(ByVal Attachment As cc.NorlaRix.Data.File)

            OpenStandardMail("", "", "", Attachment)

        End Sub


        ''' <summary>
        ''' Both fields are Shared, so every OpenStandardMail call uses the same message and the
        ''' same exit flag.
        ''' </summary>
        Private Shared WithEvents message As MapiMailMessage
        Private Shared CanExit As Boolean

        ''' <summary>
        ''' Opens a standard Email with the users mail client_
        ''' You can add more than one Attachment
        ''' </summary>
        ''' <param name="ToAddress"></param>
        ''' <param name="Subject"></param>
        ''' <param name="Body"></param>
        ''' <param name="Attachments"></param>
        ''' <remarks></remarks>
        Public Shared Sub OpenStandardMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, _
                                     ByVal Attachments As cc.NorlaRix.Data.Files)
            ' Runs only once per process, because WakeUpDone is shared. The dummy message has one
            ' empty recipient.
            If Not MapiMailMessage.WakeUpDone Then
                'Start the Client so that it is ready for the correct work
                message = New MapiMailMessage("Wake up")
                Dim WakeUp As New Recipient("")
                message.Recipients.Add(WakeUp)
                message.OpenEmail()
                message = Nothing
                MapiMailMessage.WakeUpDone = True
            End If

            message = New MapiMailMessage(Subject, Body)
            ' A Nothing or empty address compares as not greater than "". The mail then opens with
            ' no recipient.
            If [ToAddress] > "" Then
                Dim recipient As New Recipient([ToAddress])

                message.Recipients.Add(recipient)
            End If
            ' An empty Files collection still clears the Mailer folder but adds no attachments.
            ' Nothing skips the folder work entirely.
            If (Not Attachments Is Nothing) Then
                Dim Temp As cc.NorlaRix.Data.Dir = cc.NorlaRix.Data.Dir.SpecialDirs.TempDir

                ' When the Mailer subfolder can be created, its old files are deleted and the
                ' copies go there. Otherwise the copies go straight into the temp folder.
                If Temp.Dir("Mailer").Create Then
                    Temp = Temp.Dir("Mailer")
                    Temp.DeleteFiles()
                End If

                For Each Attachment As cc.NorlaRix.Data.File In Attachments

                    'Replace Attachment

                    Dim ReplaceFile As cc.NorlaRix.Data.File = Nothing
                    ' The mail client gets a copy of each attachment. If the copy yields no file,
                    ' the original path is attached instead.
                    Dim Result As cc.NorlaRix.Data.File.Result = Attachment.Copy(Temp)
                    ReplaceFile = Result.File

                    If Not ReplaceFile Is Nothing Then
                        message.Files.Add(ReplaceFile.LongName)
                    Else
                        message.Files.Add(Attachment.LongName)
                    End If
                Next

            End If

            ' Must be reset before OpenEmail, because the error handler may fire while the mail is
            ' being opened.
            CanExit = False

            message.IsAsyncron = True

            message.OpenEmail()

            Dim timeout As Date = Now.AddSeconds(6)

            ' Polls every 0.2 seconds for at most 6 seconds, pumping events while it waits.
            ' message_ErrorRaised ends the wait early by setting CanExit.
            While Not CanExit AndAlso timeout >= Now
                cc.NorlaRix.Time.WaitFor.WaitWithEvents(0.2)
            End While
            ' Reassigning the WithEvents field detaches message_ErrorRaised from this message, so
            ' later errors from it no longer set CanExit.
            message = Nothing
            GC.Collect()
            If Not CanExit Then
            End If

        End Sub


        Private Shared Sub message_ErrorRaised(ByVal sender As Object, ByVal e As MapiMailErrorEventArgs) Handles message.ErrorRaised

            ' The dialog is shown only for a non-empty message. CanExit is set either way.
            If e.Message > "" Then
                ' Text arguments are in the order German, Italian, English.
                Dim msg As String = [To].Language("Nachricht vom Email System", "Messaggio dal systema Mail", "Message from the Mail System")
                [Do].Msg(msg & vbNewLine & vbNewLine & e.Message, MsgBoxStyle.Information, [To].Language("Email System", "Sistema Mail", "Mail System"))

            End If
            CanExit = True

        End Sub


    End Class

End Namespace
