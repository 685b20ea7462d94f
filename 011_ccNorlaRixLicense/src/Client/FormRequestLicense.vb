Namespace Client
''' <summary>
''' The dialog that asks for a licence (Licenser.ShowRequestForm): it hosts the panel
''' EditRequestLicense and closes with the result the panel reports.
''' </summary>
Public Class FormRequestLicense

    Sub Fill()
        Me.Icon = My.Resources.LicenseIcon
        Me.Text = cc.To.Language("Lizenz", "Licenza d'uso", "License") & " - " & My.Master.Licenser.LicApplication.Name
        Me.EditRequestLicense1.Fill()
    End Sub

    Private Sub EditRequestLicense1_AfterCloseRequest(ByVal sender As Object, ByVal e As Design.LicenseDialogResultEventArgs) Handles EditRequestLicense1.AfterCloseRequest
        Me.DialogResult = e.Result
        Me.Close()
    End Sub

End Class
End Namespace
