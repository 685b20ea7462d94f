' STAND-IN (stubs/): Windows Simple MAPI's prepared mail, which Linux lacks. Written for 012's
' cc.NorlaRix.Remoting.Mail (MailMaster.OpenStandardMail), in that namespace, from what it calls.
' OpenEmail hands the mail to the user's mail program as Linux does it: the recipients, subject, body
' and attachments are written to an .eml file (marked X-Unsent, so mail programs open it as a draft)
' in the temp folder, and xdg-open opens that file. Where that fails, ErrorRaised tells why.

Namespace cc.NorlaRix.Remoting.Mail

    Public Class MapiMailMessage

        ''' <summary>The kinds of recipient; the values are those of EmailAddressTypes (To 1, CC 2, BCC 3).</summary>
        Public Enum RecipientType
            [To] = 1
            CC = 2
            BCC = 3
        End Enum

        ''' <summary>xdg-open needs no mail program woken up first: this starts as done.</summary>
        Public Shared WakeUpDone As Boolean = True

        Public Subject As String
        Public Body As String
        Public ReadOnly Recipients As New List(Of Recipient)
        ''' <summary>The full names of the files to attach.</summary>
        Public ReadOnly Files As New List(Of String)
        ''' <summary>True: OpenEmail returns at once and the mail is handed over on a thread of its own.</summary>
        Public IsAsyncron As Boolean

        Public Event ErrorRaised(ByVal sender As Object, ByVal e As MapiMailErrorEventArgs)

        Public Sub New(ByVal Subject As String)
            Me.New(Subject, "")
        End Sub

        Public Sub New(ByVal Subject As String, ByVal Body As String)
            Me.Subject = Subject
            Me.Body = Body
        End Sub

        Public Sub OpenEmail()
            If IsAsyncron Then
                Dim Worker As New System.Threading.Thread(AddressOf Open) With {.IsBackground = True}
                Worker.Start()
            Else
                Open()
            End If
        End Sub

        Private Sub Open()
            Try
                Dim Mail As New MimeKit.MimeMessage
                Mail.Headers.Add("X-Unsent", "1")
                For Each R As Recipient In Recipients
                    Dim Box As New MimeKit.MailboxAddress(R.DisplayName, R.Address)
                    Select Case R.RecipientType
                        Case RecipientType.CC : Mail.Cc.Add(Box)
                        Case RecipientType.BCC : Mail.Bcc.Add(Box)
                        Case Else : Mail.To.Add(Box)
                    End Select
                Next
                Mail.Subject = Subject
                Dim Builder As New MimeKit.BodyBuilder With {.TextBody = Body}
                For Each File As String In Files
                    ' The code's paths may hold "\" (Mono's MONO_IOMAP): the attachment is named after the file alone.
                    Builder.Attachments.Add(File.Replace("\"c, IO.Path.DirectorySeparatorChar))
                Next
                Mail.Body = Builder.ToMessageBody()
                Dim EmlFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "Mail-" & Guid.NewGuid.ToString("N") & ".eml")
                Mail.WriteTo(EmlFile)

                ' xdg-open ends once the mail program has the file; one that keeps it is left running.
                Dim Opener As Process = Process.Start(New ProcessStartInfo("xdg-open", """" & EmlFile & """") With {.UseShellExecute = False})
                If Opener.WaitForExit(5000) AndAlso Opener.ExitCode <> 0 Then
                    RaiseEvent ErrorRaised(Me, New MapiMailErrorEventArgs("xdg-open could not open the mail " & EmlFile, Opener.ExitCode))
                End If
            Catch ex As Exception
                ' 2: Simple MAPI's code of a general failure
                RaiseEvent ErrorRaised(Me, New MapiMailErrorEventArgs(ex.Message, 2))
            End Try
        End Sub

    End Class

    Public Class Recipient
        Public Address As String
        Public DisplayName As String
        Public RecipientType As MapiMailMessage.RecipientType = MapiMailMessage.RecipientType.To

        Public Sub New(ByVal Address As String)
            Me.New(Address, "")
        End Sub

        Public Sub New(ByVal Address As String, ByVal DisplayName As String)
            Me.Address = Address
            Me.DisplayName = DisplayName
        End Sub
    End Class

    Public Class MapiMailErrorEventArgs
        Inherits EventArgs

        Public ReadOnly Message As String
        Public ReadOnly ErrCode As Integer

        Public Sub New(ByVal Message As String, ByVal ErrCode As Integer)
            Me.Message = Message
            Me.ErrCode = ErrCode
        End Sub
    End Class

End Namespace
