' Window that hosts the registration wizard. Fill sets the icon, a title holding the application
' name, and prepares the wizard. When the wizard asks to close, its result becomes the form's
' DialogResult, and the form closes itself only on Cancel.
Imports System.ComponentModel

Namespace Design
Public Class RegistrationWizardForm

    Sub Fill()
        Me.Icon = My.Resources.LicenseIcon
        Me.Text = cc.To.Language("Registrierung des", "Registrazione del", "Registration of the") & " " & My.Master.Licenser.Application.Name
        Me.RegistrationWizard1.Fill()
    End Sub

    Private Sub RegistrationWizard1_AfterCloseRequest(ByVal sender As System.Object, ByVal e As Design.LicenseDialogResultEventArgs) Handles RegistrationWizard1.AfterCloseRequest
        Me.DialogResult = e.Result
        If e.Result = Windows.Forms.DialogResult.Cancel Then
            Me.Close()
        End If
    End Sub

    Private Sub RegistrationWizardForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This handler runs on every close, so DialogResult is left as Cancel whatever the wizard
        ' set earlier.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
