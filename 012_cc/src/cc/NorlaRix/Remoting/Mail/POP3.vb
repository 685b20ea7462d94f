' Declares a structure pairing a message number with a UID string, and an application exception
' that can carry an error message.
Namespace cc.NorlaRix.Remoting.Mail
    Public Structure EmailUid
        Public EmailId As Int32
        Public Uid As String
        Public Sub New(EmailId As Int32, Uid As String)
            Me.EmailId = EmailId
            Me.Uid = Uid
        End Sub
    End Structure

    Public Class Pop3Exception
        Inherits ApplicationException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ErrorMessage As String)
            MyBase.New(ErrorMessage)
        End Sub

    End Class

End Namespace
