Namespace cc.NorlaRix.Remoting.Mail

    ''' <summary>
    ''' A mail as the scheduler (005) fills it and as Pop3Client.GetEmails reads it from the server.
    ''' </summary>
    Public Class Email
        Inherits System.Net.Mail.MailMessage
    End Class

    ''' <summary>
    ''' The mails of MailMaster's queues: Emails (still to send) and SentEmails.
    ''' </summary>
    Public Class EmailsCollection
        Inherits List(Of System.Net.Mail.MailMessage)
    End Class

    ''' <summary>
    ''' The mails that Pop3Client.GetEmails read from the server.
    ''' </summary>
    Public Class EmailCollection
        Inherits List(Of Email)
    End Class

End Namespace
