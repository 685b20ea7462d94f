' Dialog around an identities editor. Fill sets the icon, a title chosen from German, Italian or
' English text and the close button text, then fills the editor; SetData hands the
' ApplicationClient on to the editor.
Namespace cc.NorlaRix.Remoting.TCP
Public Class IdentitiesAdminForm
    ''' <summary>
    '''  Füllt die Form mit MultiLanguageDaten
    ''' </summary>
    Public Sub Fill()
        Me.Icon = Global.My.Resources.UsersIcon
        Me.Text = cc.[To].Language("Anwender", "Utente", "User")
        Me.Cancel_Button.Text = My.Texts.Close
        IdentitiesAdminEditor1.Fill()
    End Sub

    Public Overloads Sub SetData(ByVal ApplicationClient As ApplicationClient)
        Me.IdentitiesAdminEditor1.SetData(ApplicationClient)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Set before Close so a ShowDialog caller receives Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

End Class
End Namespace
