' Modal password prompt driven by an InputPasswordFormArgs object. Fill copies texts from Args and
' changes the layout for renew mode. The OK handler stores the typed value in Args.ResultPassword,
' then validates it. On failure it waits for a growing delay before showing the error. Validation
' has three modes: renew needs two equal non-empty entries, accept-any needs any non-empty entry,
' and otherwise the entry must match Args.Passwords exactly or by a prefix pattern.
Namespace cc.NorlaRix.Control
Public Class InputPasswordForm
    Private Args As InputPasswordFormArgs

#Region " vars for wrong password input"
    ''' <summary>
    ''' Delay in seconds before the wrong-password message. It is shared by all instances, so it
    ''' grows 1, 3, 5 across dialogs until a successful entry sets it to 0.
    ''' </summary>
    Private Shared Secs As Integer = 1
#End Region


#Region " fill"
    Public Sub Fill(Args As InputPasswordFormArgs)
        Me.Args = Args
        Me.Text = Args.Title
        Me.lbInfo.Text = Args.Text
        If Not Me.lbInfo.Text.EndsWith(":") Then
            Me.lbInfo.Text += ":"
        End If
        Me.txPassword.TextField.PasswordChar = "*"

        ' Renew mode shows the entry in clear text and reveals the second field. It moves OK and
        ' Cancel level with the two fields and adds 22 to the form height for the extra row.
        If Args.IsRenewPassword Then
            Me.txPassword.TextField.PasswordChar = ""
            Me.txPassword.LabelWidth = 120
            Me.txPassword.Text = [To].Language("Neues Password", "Nuova password", "New password")
            Me.txPassword2.Text = [To].Language("Password wiederholen", "Ripetere la password", "Repeat password")
            Me.txPassword.Width = 250
            Me.txPassword2.Width = 250
            Me.txPassword2.Visible = True
            Me.bOk.Top = Me.txPassword.Top
            Me.bCancel.Top = Me.txPassword2.Top
            Me.Height += 22
        End If

        Me.bCancel.Text = cc.My.Texts.Cancel
    End Sub
#End Region

#Region " validate, Evaluate result"
    Public Function ValidatePassword() As Boolean
        If Args.IsRenewPassword Then
            Return Not Me.txPassword.IsEmpty _
               AndAlso Me.txPassword.Value = Me.txPassword2.Value
        ElseIf Args.IsAcceptAnyPW Then
            Return Not Me.txPassword.IsEmpty
        Else
            If Args.Passwords.Contains(Me.txPassword.Value) Then
                Return True
            ElseIf HasMatchPW() Then
                Return True
            Else
                ' No password matched, so after a one-second pause the function ends without
                ' Return and yields False.
                [Do].WaitWithEvents(1.0)
            End If
        End If
    End Function
#End Region

    Private Function HasMatchPW() As Boolean
        For Each sPbWithWildcard In Args.Passwords
            Dim iPos As Integer = sPbWithWildcard.IndexOf("***/")
            If iPos > 0 Then
                Dim sPbWithoutWildcard As String = sPbWithWildcard.Substring(0, iPos)
                Dim sPassword As String = Strings.Left(txPassword.Value, sPbWithoutWildcard.Length)
                If sPbWithoutWildcard = sPassword Then
                    Return True
                End If
            End If
        Next
    End Function

    Public Function GetPassword() As String
        Return Me.txPassword.Value
    End Function


    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bOk.Click
        ' Stored before validation, so Args keeps the typed value even when the check fails.
        Args.ResultPassword = Me.txPassword.Value
        If ValidatePassword() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Secs = 0
        Else
            [Do].CursorWait()
            Me.Cursor = Cursor.Current

            [Do].WaitWithEvents(Secs)

            [Do].Msg([To].Language("Falsches Password", "Password errata", "False password"))
            [Do].CursorReset()
            Me.Cursor = Cursor.Current
            Secs += 2
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txPassword_AfterValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txPassword.AfterValueChange, txPassword2.AfterValueChange
        ' Args is tested because value-change events can fire before Fill assigns it. In renew
        ' mode OK stays disabled until both entries are equal and non-empty.
        If Args IsNot Nothing AndAlso Args.IsRenewPassword Then
            Me.bOk.Enabled = Me.txPassword.Value > "" _
             AndAlso Me.txPassword.Value = Me.txPassword2.Value
        End If
    End Sub

End Class
End Namespace
