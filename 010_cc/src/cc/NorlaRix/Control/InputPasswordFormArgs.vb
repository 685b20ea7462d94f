' Settings and result holder for InputPasswordForm. AskForPassword builds the dialog from these
' fields and returns True only when the dialog closes with OK and the password validates.
Namespace cc.NorlaRix.Control
Public Class InputPasswordFormArgs
    Public Title As String = [To].Language("Passwort", "Password", "Password")
    Public Text As String = [To].Language("Bitte das Passwort eingeben", "Per favore immettere la Password", "Please enter the Password")
    Public Passwords As cc.NorlaRix.Text.StringCollection = New cc.NorlaRix.Text.StringCollection()
    ' Support passwords like:
    ' xxxx***/
    Public ResultPassword As String
    Public IsAcceptAnyPW As Boolean  ' Accept any password input as success
    Public IsRenewPassword As Boolean  ' input a new password (in whatever force)

    ''' <summary>
    ''' The result stays False unless the dialog returns OK. The dialog is disposed either way, and
    ''' ResultPassword keeps the last value submitted with OK.
    ''' </summary>
    Public Function AskForPassword() As Boolean
        Dim dlg As InputPasswordForm = New InputPasswordForm()
        dlg.Fill(Me)
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            AskForPassword = dlg.ValidatePassword()
        End If
        dlg.Dispose()

    End Function

End Class
End Namespace
