' Dialog that shows licensing file data through its EditInfo1 editor: Fill sets the captions and
' prepares the editor, SetData hands the data on, and Cancel closes it with a Cancel result.
Imports cc.NorlaRix.License.Server

Namespace Design
Public Class FormInfo

    Sub Fill()
        Me.Text = cc.To.Language("Lizenzverwaltung", "Gestione Licenza", "License management")
        Me.bCancel.Text = cc.To.Language("Abbrechen", "Annulla", "Cancel")
        Me.EditInfo1.Fill()
    End Sub

    Sub SetData(ByVal Value As LicensingFileData)
        Me.EditInfo1.SetData(Value)
    End Sub

    Private Sub bCancel_Close(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
