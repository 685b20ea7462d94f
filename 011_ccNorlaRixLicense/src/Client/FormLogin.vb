Namespace Client
''' <summary>
''' The seller's login at the licence server (Licenser.LoginAsSeller): user id, password and
''' whether the password is kept. Fill shows it and, on OK, writes the entries back into User.
''' </summary>
Public Class FormLogin

    Function Fill(ByRef User As Server.UserData) As DialogResult
        Me.Icon = My.Resources.LicenseIcon
        Me.Text = cc.To.Language("Anmeldung am Lizenzserver", "Accesso al Server delle licenze", "Login to the License Server")
        lbUserId.Text = cc.To.Language("Benutzer", "Utente", "User")
        lbPassword.Text = cc.To.Language("Passwort", "Password", "Password")
        chKeepPW.Text = cc.To.Language("Passwort merken", "Ricorda la password", "Keep the password")
        bOK.Text = cc.To.Language("Anmelden", "Accedi", "Login")
        bCancel.Text = cc.To.Language("Abbrechen", "Annulla", "Cancel")
        txUserId.Text = User.UserId
        txPassword.Text = User.Password
        chKeepPW.Checked = User.KeepPW
        If ShowDialog() = Windows.Forms.DialogResult.OK Then
            User.UserId = txUserId.Text.Trim
            User.Password = txPassword.Text
            User.KeepPW = chKeepPW.Checked
        End If
        Return DialogResult
    End Function

End Class
End Namespace
