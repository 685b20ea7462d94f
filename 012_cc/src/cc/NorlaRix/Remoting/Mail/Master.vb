Namespace cc.NorlaRix.Remoting

    ''' <summary>
    ''' The MailMaster that programs open their mails through (011: Remoting.Master.MailMaster).
    ''' </summary>
    Public Module Master
        Public ReadOnly MailMaster As New Mail.MailMaster
    End Module

End Namespace
