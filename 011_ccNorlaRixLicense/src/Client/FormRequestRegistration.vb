Namespace Client
''' <summary>
''' The dialog that asks for a registration (Licenser.ShowRequestForm): it hosts the panel
''' EditRequestRegistration and closes with the result the panel reports.
''' </summary>
Public Class FormRequestRegistration

    Sub Fill()
        Me.Icon = My.Resources.LicenseIcon
        Me.Text = cc.To.Language("Registrierung", "Registrazione", "Registration") & " - " & My.Master.Licenser.LicApplication.Name
        Me.EditRequestRegistration1.Fill()
    End Sub

    Private Sub EditRequestRegistration1_AfterCloseRequest(ByVal sender As Object, ByVal e As Design.LicenseDialogResultEventArgs) Handles EditRequestRegistration1.AfterCloseRequest
        Me.DialogResult = e.Result
        Me.Close()
    End Sub

End Class
End Namespace
