' Modal dialog that fills its embedded editor, shows itself, and returns OK or Cancel according to
' which button closed it.
Option Compare Text
Namespace NorlaRix.Text.Texts
Public Class TextsForm

    Function Fill() As System.Windows.Forms.DialogResult
        ' Runs before ShowDialog, which blocks until the form closes, so the editor is filled
        ' before the user sees it.
        TextsEditor1.Fill()
        Return Me.ShowDialog
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TextsEditor1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
