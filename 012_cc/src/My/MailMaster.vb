' Keeps one shared mail context for the application: it stores server credentials, caches POP3 and
' SMTP clients, queues outgoing messages and opens messages in the system's standard mail program.
' SetServerData must run before the first use of the default Pop3Client or SmtpClient, because
' both are built once from the stored values and then cached until Dispose. Every message built
' through EmailFrom or a Send overload is first added to Emails. A successful Send moves it to
' SentEmails. The OpenStandardMail overloads all funnel into the EmailAddresses-and-Files version,
' which drives a MapiMailMessage and waits for its error event or a timeout.
Imports System.Net.Mail
Imports cc
Imports cc.NorlaRix.Net
Imports cc.NorlaRix.Execution
Imports cc.NorlaRix.Remoting.Mail
Imports cc.NorlaRix.Time
Imports Data = cc.NorlaRix.Data

Namespace My
Public Module MailMaster

    Private mMailServer As String
    Private mUserName As String
    Private mPassword As String


    ''' <summary>
    ''' Only stores the values; clients already cached keep their old settings until Dispose clears
    ''' them.
    ''' </summary>
    Public Sub SetServerData(ByVal MailServer As String, ByVal UserName As String, ByVal Password As String)
        MailMaster.mMailServer = MailServer
        MailMaster.mUserName = UserName
        MailMaster.mPassword = Password
    End Sub


#Region " IsUseDisplayName "
    ''' <summary>
    ''' When False, MAPI recipients get only the address, even if a display name is present.
    ''' </summary>
    Public IsUseDisplayName As Boolean = True
#End Region

#Region " Pop3Client "
    Private mPop3Client As Pop3Client
    '///<summary>
    '/// Öffnet die Verbindung zu einem (eventuell schen eingeloggten) Pop3Client.
    '/// Hier wird ein neuer Pop3Client erstellt und die Login Daten gesetzt.
    '/// Der Zugriff kann soo schneller erfolgen, da die Kommunikation zum Mail
    '/// Server nicht unterbrochen werden soll.
    '///</summary>
    Public ReadOnly Property Pop3Client() As Pop3Client
        Get
            ' The default client comes from the shared lookup, so it is the same object found in
            ' Pop3Clients for the stored server and user.
            If mPop3Client Is Nothing Then
                mPop3Client = MailMaster.Pop3Client(mMailServer, mUserName, mPassword)
            End If
            Return mPop3Client
        End Get
    End Property
#End Region

#Region " Pop3Clients "
    Private WithEvents mPop3Clients As Pop3ClientCollection
    '///<summary>
    '/// Gibt einen Pop3Client zurück.
    '/// Eventuell schon während der Laufzeit geöffnet.
    '///</summary>
    Public ReadOnly Property Pop3Client( _
                            ByVal MailServer As String, _
                            ByVal UserName As String, _
                            ByVal Password As String _
                          ) As Pop3Client
        Get
            ' Clients are matched by server and user name only. A match gets the new password
            ' written into it instead of a second client being created.
            For Each Client As Pop3Client In Pop3Clients
                If (Client.MailServer = MailServer) _
                  AndAlso (Client.Username = UserName) Then
                    Client.mPassword = Password
                    Return Client
                End If
            Next
            ' A new client uses port 110. Adding it to Pop3Clients raises Added, which hooks its
            ' Trace output into this module's Trace event.
            Dim NewClient As Pop3Client = New Pop3Client(MailServer, 110, False, UserName, Password)
            Pop3Clients.Add(NewClient)
            Return NewClient
        End Get
    End Property
    '///<summary>Gibt die bereits geöffneten Pop3Clients zurück,</summary>
    Public ReadOnly Property Pop3Clients() As Pop3ClientCollection
        Get
            If mPop3Clients Is Nothing Then
                mPop3Clients = New Pop3ClientCollection()
            End If
            Return mPop3Clients
        End Get
    End Property

    '///<summary>Gibt die Emails im Hauptordner des Default Pop3Clients zurück.</summary>
    Public Function GetEmails() As EmailCollection
        ' Goes through the default Pop3Client, so SetServerData must have run before the first
        ' call.
        Return Pop3Client.GetEmails()
    End Function

    Private Sub mPop3Clients_Added(ByVal sender As Object, ByVal e As Pop3ClientCollectionEventArgs) Handles mPop3Clients.Added
        ' Dispose removes this same handler before disconnecting each client.
        AddHandler e.Pop3Client.Trace, AddressOf TraceEvents
    End Sub


#End Region

#Region " SendMail "
#Region " Email "
    Private mEmail As MailMessage
    '///<summary>Initialisiert den Ersten MailMessage</summary>
    Public Property Email() As MailMessage
        Get
            ' The first read creates an empty message and queues it in Emails, so it is sent by
            ' the next SendEmails unless replaced or removed.
            If mEmail Is Nothing Then
                mEmail = New MailMessage()
                Emails.Add(mEmail)
            End If
            Return mEmail
        End Get
        Set(ByVal Value As MailMessage)
            ' The setter swaps which message is queued. The old one is taken out of Emails and the
            ' new one, if not Nothing, is added. Setting Nothing only unqueues the current one.
            If Not Value Is mEmail Then
                If Not IsNothing(mEmail) AndAlso Emails.Contains(mEmail) Then
                    Emails.Remove(mEmail)
                End If
                mEmail = Value
                If Not IsNothing(Value) Then
                    Emails.Add(mEmail)
                End If
            End If
        End Set
    End Property
#End Region

#Region " Emails "
    Private mEmails As EmailsCollection
    '///<summary>Eine Liste der Emails die noch gesendet werden sollen</summary>
    Public ReadOnly Property Emails() As EmailsCollection
        Get
            If mEmails Is Nothing Then
                mEmails = New EmailsCollection()
            End If
            Return mEmails
        End Get
    End Property
    Private mSentEmails As EmailsCollection
    '///<summary>Eine Liste der Emails die bereits gesendet wurden</summary>
    Public ReadOnly Property SentEmails() As EmailsCollection
        Get
            If mSentEmails Is Nothing Then
                mSentEmails = New EmailsCollection()
            End If
            Return mSentEmails
        End Get
    End Property
#End Region

#Region " EmailFrom "
    '///<summary>Initialisiert einen MailMessage.</summary>
    Public Function EmailFrom(ByVal From As MailAddress, ByVal [To] As MailAddress) As MailMessage
        ' Same as the full overload with an empty subject and body; the message is still queued.
        Return MailMaster.EmailFrom(From, [To], "", "")
    End Function
    '///<summary>Initialisiert einen MailMessage.</summary>
    Public Function EmailFrom(ByVal From As MailAddress, ByVal [To] As MailAddress, ByVal Subject As String, ByVal Body As String) As MailMessage
        Dim Email As MailMessage
        Email = New MailMessage(From, [To])
        ' Every message built here is plain text with an ISO-8859-1 body. It is added to Emails
        ' before it is returned, so an unsent message stays queued.
        Email.IsBodyHtml = False
        Email.BodyEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
        Email.Subject = Subject
        Email.Body = Body
        Emails.Add(Email)
        Return Email
    End Function
#End Region

#Region " Send "
    '///<summary>Sendet eine Nachricht die bereits initialisiert ist.</summary>
    Public Function [Send](ByVal Email As MailMessage) As Boolean
        ' Uses the cached default SmtpClient built from the SetServerData values.
        Send = MailMaster.Send(SmtpClient, Email)
    End Function
    '///<summary>Sendet eine Nachricht die bereits initialisiert ist.</summary>
    Public Function [Send](ByVal SmtpClient As SmtpClient, ByVal Email As MailMessage) As Boolean
        ' Any exception from sending ends the function without a Return, so it yields the Boolean
        ' default False and the message stays in Emails.
        Try
            SmtpClient.Send(Email)
            If Emails.Contains(Email) Then
                Emails.Remove(Email)
            End If
            ' Checking first keeps a message that is sent twice from appearing twice in
            ' SentEmails.
            If Not SentEmails.Contains(Email) Then
                SentEmails.Add(Email)
            End If
            Return True
        Catch Exception As Exception
        End Try
    End Function
    '///<summary>Sendet eine Nachricht.</summary>
    Public Function [Send](ByVal From As String, ByVal [To] As String, ByVal Subject As String, ByVal Body As String) As Boolean
        Dim Email As MailMessage = EmailFrom(New MailAddress(From), New MailAddress([To]), Subject, Body)
        Return Send(Email)
    End Function
    '///<summary>Sendet eine Nachricht.</summary>
    Public Function [Send](ByVal From As MailAddress, ByVal [To] As MailAddress, ByVal Subject As String, ByVal Body As String) As Boolean
        Dim Email As MailMessage = EmailFrom(From, [To], Subject, Body)
        Return Send(Email)
    End Function
    '///<summary>Sendet eine Nachricht.</summary>
    Public Function [Send](ByVal From As MailAddress, ByVal [To] As EmailAddresses, ByVal Subject As String, ByVal Body As String) As Boolean
        ' The first address of the collection becomes the To recipient, so the collection needs at
        ' least one entry.
        Dim EmailAddr As EmailAddress = [To](0)
        Dim Addr As MailAddress = New MailAddress(EmailAddr.Address, EmailAddr.DisplayName)
        Dim Email As MailMessage = EmailFrom(From, Addr, Subject, Body)
        If [To].Count > 1 Then
            ' All addresses, the first included, go into CC; the following RemoveAt drops the
            ' first again. For example, for [a, b, c], To is a and CC ends as b, c.
            For Each MailAddress As EmailAddress In [To]
                Email.CC.Add(MailAddress)
            Next
            'Die erste ist als 'To'-Adresse gesetzt
            Email.CC.RemoveAt(0)
        End If
        Return Send(Email)
    End Function
    '///<summary>Sendet eine Nachricht.</summary>
    Public Function [Send](ByVal From As String, ByVal [To] As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment As Data.File) As Boolean
        Dim FromAddress As New MailAddress(From)
        Dim ToAddress As New MailAddress([To])
        ' The attachment is opened from the file's full path when the Attachment is constructed.
        Dim MailAttachment As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(Attachment.LongName)
        Dim Email As MailMessage = EmailFrom(FromAddress, ToAddress, Subject, Body)
        Email.Attachments.Add(MailAttachment)
        ' On failure the attachment is left open because the message is still queued in Emails
        ' with it.
        If Not Send(Email) Then Return False
        ' A sent message releases its file; a queued one keeps it for SendEmails.
        MailAttachment.Dispose()
        Return True
    End Function
#End Region
#End Region

#Region " SendEmails "
    '///<summary>Versendet die Emails mit dem Default SmtpClient.</summary>
    Public Function SendEmails() As Boolean
        Return SendEmails(SmtpClient)
    End Function
    '///<summary>Versendet die Emails mit dem angegeben SmtpClient.</summary>
    Public Function SendEmails(ByVal SmptClient As SmtpClient) As Boolean
        SendEmails = True
        Dim Email As MailMessage
        ' Iterates over a snapshot because each successful Send removes its message from Emails
        ' during the loop.
        For Each Email In Emails.ToArray()
            ' Uses And, not AndAlso, so every queued message is tried even after a failure. For
            ' example, three messages with the second failing yield False, the first and third
            ' move to SentEmails, and the second stays queued.
            SendEmails = SendEmails And Send(SmptClient, Email)
        Next
        Return SendEmails
    End Function
#End Region

#Region " SmtpClient "
#Region " SmtpClient "
    Private mSmtpClient As SmtpClient
    '///<summary>Initialisiert den Default SmtpClient</summary>
    Public ReadOnly Property SmtpClient() As SmtpClient
        Get
            If mSmtpClient Is Nothing Then
                ' Built once with the stored server data and network delivery; later SetServerData
                ' calls don't affect it until Dispose resets the field.
                mSmtpClient = New SmtpClient(mMailServer)
                mSmtpClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword)
                mSmtpClient.DeliveryMethod = SmtpDeliveryMethod.Network
            End If
            Return mSmtpClient
        End Get
    End Property
#End Region

#Region " SmtpClient() "
    '///<summary>Erstellt einen neuen SmtpClient.</summary>
    Public ReadOnly Property SmtpClient( _
                             ByVal MailServer As String, _
                             ByVal UserName As String, _
                             ByVal Password As String _
                           ) As SmtpClient
        Get
            ' Unlike the default SmtpClient, each read builds a new client that is not cached.
            SmtpClient = New System.Net.Mail.SmtpClient(MailServer)
            SmtpClient.Credentials = New System.Net.NetworkCredential(UserName, Password)
            SmtpClient.DeliveryMethod = SmtpDeliveryMethod.Network
            Return SmtpClient
        End Get
    End Property
#End Region

#End Region

#Region " Dispose "
    ''' <summary>
    ''' Releases everything the module holds. Stored server data survives, so the next access to a
    ''' default client or Email rebuilds it from the same credentials.
    ''' </summary>
    Public Sub Dispose()
        'Pop3Client
        If Not mPop3Clients Is Nothing Then
            Dim Pop3Client As Pop3Client
            For Each Pop3Client In Pop3Clients
                ' The handler is removed before disconnecting, so trace output from the disconnect
                ' is no longer forwarded.
                RemoveHandler Pop3Client.Trace, AddressOf TraceEvents
                Pop3Client.Disconnect()
            Next
            Pop3Clients.Clear()
            mPop3Clients = Nothing
        End If
        'Emails
        If Not mEmails Is Nothing Then
            Dim Mail As MailMessage
            ' Messages in both lists are disposed, which also releases their attachments,
            ' including files kept open by the attachment Send overload after a failed send.
            For Each Mail In Emails
                Mail.Dispose()
            Next
            Emails.Clear()
            mEmails = Nothing
        End If
        If Not mSentEmails Is Nothing Then
            Dim Mail As MailMessage
            For Each Mail In SentEmails
                Mail.Dispose()
            Next
            SentEmails.Clear()
            mSentEmails = Nothing
        End If
        'Defaults
        mEmail = Nothing
        mPop3Client = Nothing
        mSmtpClient = Nothing
    End Sub
#End Region

#Region " TraceEvent "
    Private Sub TraceEvents(ByVal Text As String)
        ' The trace text is passed both as the sender and as BodyTxt of the event arguments.
        RaiseEvent Trace(Text, New MailEventArgs With {.BodyTxt = Text})
    End Sub

    Public Event Trace As TraceEventHandler
    Public Delegate Sub TraceEventHandler(ByVal sender As Object, ByVal e As MailEventArgs)
#End Region

#Region " OpenStandardMail "
    Public Sub OpenStandardMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String)
        ' An empty file list means no attachment; the call goes through the string-address
        ' overload below.
        MailMaster.OpenStandardMail(ToAddress, Subject, Body, New Data.Files)
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddress As EmailAddress, ByVal MailText As MailText)
        ' Umlauts in the MailText are replaced before its subject and body are read.
        MailText.ReplaceUmlaute()
        MailMaster.OpenStandardMail(ToAddress, MailText.Subject, MailText.Body)
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddress As EmailAddress, ByVal Subject As String, ByVal Body As String)
        Dim ToAddresses As EmailAddresses = New EmailAddresses
        If Not ToAddress Is Nothing Then
            ToAddresses.Add(ToAddress)
        End If
        ' A Nothing address results in an empty recipient list; Nothing for the files skips the
        ' attachment step entirely.
        OpenStandardMail(ToAddresses, Subject, Body, CType(Nothing, Data.Files))
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment As Data.File)
        Dim Attachments As Data.Files = Nothing
        If Not Attachment Is Nothing Then
            Attachments = New Data.Files
            Attachments.Add(Attachment)
        End If
        OpenStandardMail(ToAddress, Subject, Body, Attachments)
    End Sub

    Public Sub OpenStandardMail(ByVal Attachment As Data.File)
        ' Opens a message with only the file attached, no recipient, subject or body.
        OpenStandardMail("", "", "", Attachment)
    End Sub

#Region " OpenEmail "

    ''' <summary>
    ''' Holds the message being opened so that its ErrorRaised event reaches message_ErrorRaised
    ''' while the wait loop runs.
    ''' </summary>
    Private WithEvents message As MapiMailMessage
    ''' <summary>
    ''' Set by message_ErrorRaised to end the wait in OpenStandardMail before its timeout.
    ''' </summary>
    Private CanExit As Boolean


#Region " OpenEmail( ... ) "

    Public Sub OpenStandardMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachments As Data.Files)
        ' An empty or Nothing address compares as not greater than "", so the message opens with
        ' an empty recipient list.
        If ToAddress > "" Then
            Dim ToAddresses As EmailAddress = New EmailAddress(ToAddress)
            OpenStandardMail(ToAddresses, Subject, Body, Attachments)
        Else
            Dim ToAddresses As EmailAddresses = New EmailAddresses
            OpenStandardMail(ToAddresses, Subject, Body, Attachments)
        End If
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddress As EmailAddress, ByVal MailText As MailText, ByVal Attachment As Data.File)
        MailText.ReplaceUmlaute()
        MailMaster.OpenStandardMail(ToAddress, MailText.Subject, MailText.Body, Attachment)
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddress As EmailAddress, ByVal Subject As String, ByVal Body As String, ByVal Attachment As Data.File)
        ' The list is always created, so a Nothing attachment gives an empty list rather than
        ' Nothing.
        Dim Attachments As Data.Files = New Data.Files
        If Not Attachment Is Nothing Then
            Attachments.Add(Attachment)
        End If
        OpenStandardMail(ToAddress, Subject, Body, Attachments)
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddress As EmailAddress, ByVal Subject As String, ByVal Body As String, ByVal Attachments As Data.Files)
        Dim ToAddresses As EmailAddresses = New EmailAddresses
        ToAddresses.Add(ToAddress)
        OpenStandardMail(ToAddresses, Subject, Body, Attachments)
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddresses As EmailAddresses, ByVal MailText As MailText, ByVal Attachments As Data.Files)
        MailText.ReplaceUmlaute()
        MailMaster.OpenStandardMail(ToAddresses, MailText.Subject, MailText.Body, Attachments)
    End Sub

    Public Sub OpenStandardMail(ByVal ToAddresses As EmailAddresses, ByVal Subject As String, ByVal Body As String, ByVal Attachments As Data.Files)
        ' Saved here and restored at the end, so the process's current directory is the same after
        ' the mail program has been opened.
        Dim CurrentDirectory As String = System.Environment.CurrentDirectory
        'Wecken
        If Not MapiMailMessage.WakeUpDone Then
            message = New MapiMailMessage("Wake up")
            Dim Recipient As Recipient = New Recipient("")
            message.Recipients.Add(Recipient)
            message.OpenEmail()
            message = Nothing
            MapiMailMessage.WakeUpDone = True
        End If
        message = New MapiMailMessage(Subject, Body)
        Dim TimeOut As Date
        Dim First As Boolean
        If Not ToAddresses Is Nothing Then
            For Each ToAddress As EmailAddress In ToAddresses
                Dim Recipient As Recipient
                ' The display name is used only when it is non-empty and IsUseDisplayName is True.
                If (ToAddress.DisplayName > "") AndAlso (IsUseDisplayName) Then
                    Recipient = New Recipient(ToAddress.Address, ToAddress.DisplayName)
                Else
                    Recipient = New Recipient(ToAddress.Address)
                End If
                ' An address without a type becomes To if no To recipient came before it,
                ' otherwise CC. For example, [a (no type), b (no type)] gives a as To and b as CC.
                ' An explicit To anywhere earlier turns later untyped ones into CC.
                If ToAddress.Type = EmailAddressTypes.Empty Then
                    If Not First Then
                        Recipient.RecipientType = MapiMailMessage.RecipientType.To
                    Else
                        Recipient.RecipientType = MapiMailMessage.RecipientType.CC
                    End If
                Else
                    Recipient.RecipientType = ToAddress.Type
                End If
                If Recipient.RecipientType = MapiMailMessage.RecipientType.To Then
                    First = True
                End If
                message.Recipients.Add(Recipient)
            Next
        End If
        If Not Attachments Is Nothing Then
            If Attachments.Count <> 0 Then
                ' Attachments are copied into a Mailer subfolder of the temp folder, whose older
                ' files are deleted first. If Create returns False, the copies go into the temp
                ' folder itself.
                Dim TempDir As Data.Dir = Data.Dir.SpecialDirs.TempDir
                If TempDir.Dir("Mailer").Create Then
                    TempDir = TempDir.Dir("Mailer")
                    TempDir.DeleteFiles()
                End If
                For Each File As Data.File In Attachments
                    Dim TempFile As Data.File = Nothing
                    TempFile = File.Copy(TempDir).File
                    ' If the copy yields no file, the original path is attached instead.
                    If Not TempFile Is Nothing Then
                        message.Files.Add(TempFile.LongName)
                    Else
                        message.Files.Add(File.LongName)
                    End If
                Next
            End If
        End If
        ' Reset before opening, so an error from an earlier message cannot end this wait early.
        CanExit = False
        message.IsAsyncron = True
        message.OpenEmail()
        ' Waits at most six seconds, pumping events every 0.2 seconds so ErrorRaised can arrive.
        ' In the shown code only that handler sets CanExit; otherwise the loop runs until the
        ' timeout.
        TimeOut = Now.AddSeconds(6)
        Do Until (CanExit) OrElse (TimeOut < Now)
            WaitFor.WaitWithEvents(0.2)
        Loop
        message = Nothing
        GC.Collect()
        System.Environment.CurrentDirectory = CurrentDirectory
    End Sub

    Private Sub message_ErrorRaised(ByVal sender As Object, ByVal e As MapiMailErrorEventArgs) Handles message.ErrorRaised
        ' An error with empty text shows nothing but still ends the wait in OpenStandardMail.
        If e.Message > "" Then
            Dim arg As New BeforeMailErrorMessageEventArgs(e.ErrCode, e.Message)
            ' Handlers can set Cancel on the arguments to suppress the message box shown next.
            RaiseEvent BeforeMailErrorMessage(sender, arg)
            If Not arg.Cancel Then
                Dim RemarkMsg As String = [To].Language("Nachricht vom E-Mail System", _
                                                    "Messaggio dal systema e-mail", _
                                                    "Message from the e-mail System")
                ' The box shows the heading, a blank line, then the error text with its code in
                ' parentheses, e.g. "text (5)".
                [Do].Msg(RemarkMsg & vbCrLf & vbCrLf & e.Message & " (" & e.ErrCode & ")", _
                        MsgBoxStyle.Information, [To].Language("E-Mail System", "Sistema e-mail", "E-mail System"))
            End If
        End If
        CanExit = True
    End Sub

    ''' <summary>
    ''' Carries the MAPI error code and text to BeforeMailErrorMessage handlers; the Cancel flag
    ''' used by message_ErrorRaised comes from BeforeEventArgs.
    ''' </summary>
    Public Class BeforeMailErrorMessageEventArgs
        Inherits BeforeEventArgs

        Public Sub New(ByVal ErrCode As Integer, ByVal Message As String)
            Me.ErrCode = ErrCode
            Me.Message = Message
        End Sub

        Public ReadOnly ErrCode As Integer
        Public ReadOnly Message As String

    End Class

    ''' <summary>
    ''' Raised before the error message box; it fires only for errors with non-empty text.
    ''' </summary>
    Public Event BeforeMailErrorMessage(ByVal sender As Object, ByVal e As BeforeMailErrorMessageEventArgs)

#End Region

#End Region

#End Region

End Module

End Namespace
