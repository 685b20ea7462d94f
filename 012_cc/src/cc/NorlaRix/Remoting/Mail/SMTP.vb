' Sends mail through one lazily built SmtpClient, which keeps the server and credentials passed to
' the constructor. MessageFrom builds plain-text messages and queues them in Messages. Send
' delivers one message and, on success, removes it from that queue and disposes it; on failure it
' stores the exception in LastEx and returns False. Port and SSL may be set before or after the
' client exists, because the setters also update a client that is already built.
Imports System.Net.Mail
Imports System.Text
Namespace cc.NorlaRix.Remoting.Mail
    Public Class SMTP
        Private mMailServer As String
        Private mUserName As String
        Private mPassword As String
        Private mSmtpPort As Int32
        Private mIsSSL As Boolean
        Private mMessage As MailMessage
        Private mMessages As List(Of MailMessage)
        ''' <summary>
        ''' Holds the exception from the latest failed Send; each Send clears it first, so it is
        ''' Nothing after a success.
        ''' </summary>
        Public LastEx As Exception

        Public Sub New(MailServer As String, Username As String, Password As String)
            mMailServer = MailServer
            mUserName = Username
            mPassword = Password
        End Sub

        Public Property SmtpPort As Int32
            Get
                Return mSmtpPort
            End Get
            Set(value As Int32)
                mSmtpPort = value
                ' Only a client that already exists needs updating here; a client built later
                ' reads the stored port itself.
                If mSmtpClient IsNot Nothing Then mSmtpClient.Port = value
            End Set
        End Property

        Public Property IsSSL As Boolean
            Get
                Return mIsSSL
            End Get
            Set(value As Boolean)
                mIsSSL = value
                If mSmtpClient IsNot Nothing Then mSmtpClient.EnableSsl = value
            End Set
        End Property

        Public Property Message As MailMessage
            Get
                ' Created on first read; Send clears the field after sending this message, so the
                ' next read returns a new, empty message.
                If mMessage Is Nothing Then mMessage = New MailMessage
                Return mMessage
            End Get
            Set(value As MailMessage)
                mMessage = value
            End Set
        End Property

        Public ReadOnly Property Messages As List(Of MailMessage)
            Get
                If mMessages Is Nothing Then mMessages = New List(Of MailMessage)
                Return mMessages
            End Get
        End Property

        Public Function MessageFrom(From As MailAddress, [To] As MailAddress) As MailMessage
            Return MessageFrom(From, [To], String.Empty, String.Empty)
        End Function

        Public Function MessageFrom(From As MailAddress, [To] As MailAddress, Subject As String, Body As String) As MailMessage
            Dim mMsg As New MailMessage(From, [To])
            mMsg.IsBodyHtml = False
            ' Send later overwrites the body and subject encodings with UTF-8.
            mMsg.BodyEncoding = Encoding.GetEncoding("ISO-8859-1")
            mMsg.Subject = Subject
            mMsg.Body = Body
            Messages.Add(mMsg)
            Return mMsg
        End Function

        Public Function Send(Email As MailMessage) As Boolean
            Try
                Email.BodyEncoding = Encoding.UTF8
                Email.SubjectEncoding = Encoding.UTF8
                LastEx = Nothing
                SmtpClient.Send(Email)
                ' Reached only when delivery did not throw; on failure the message stays in
                ' Messages and is not disposed.
                If Messages.Contains(Email) Then
                    Messages.Remove(Email)
                End If
                Email.Dispose()
                ' Drops the disposed message so the Message property will not return it again.
                If Email Is mMessage Then mMessage = Nothing
                Return True
            Catch ex As Exception
                LastEx = ex
            End Try
            Return False
        End Function

        Public Function Send(From As MailAddress, [To] As MailAddress, Subject As String, Body As String) As Boolean
            ' The message is queued in Messages first, so it remains there if sending fails.
            Dim msg As MailMessage = MessageFrom(From, [To], Subject, Body)
            Return Send(msg)
        End Function

        Private mSmtpClient As SmtpClient
        Public ReadOnly Property SmtpClient As SmtpClient
            Get
                If mSmtpClient Is Nothing Then
                    mSmtpClient = New SmtpClient(mMailServer)
                    mSmtpClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword)
                    mSmtpClient.DeliveryMethod = SmtpDeliveryMethod.Network
                    ' A port of zero, the value when never set, leaves the client's default port
                    ' unchanged.
                    If (SmtpPort > 0) Then mSmtpClient.Port = SmtpPort
                    mSmtpClient.EnableSsl = IsSSL
                End If
                Return mSmtpClient
            End Get
        End Property

    End Class
End Namespace
