Namespace Control.Net
''' <summary>
''' The list of the default mail texts as a tree whose tool bar adds, edits and deletes them; each
''' change is saved by the list's owner as it is made, so the form only closes.
''' </summary>
Public Class MailDefaultTextsForm
    Inherits Form

    Public ReadOnly MailDefaultTextsEditor As New MailDefaultTextsEditor
    Private WithEvents bClose As New System.Windows.Forms.Button

    Public Sub New()
        ClientSize = New Size(480, 400)
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        MailDefaultTextsEditor.Dock = DockStyle.Fill
        bClose.Dock = DockStyle.Bottom
        bClose.Height = 30
        Controls.Add(MailDefaultTextsEditor)
        Controls.Add(bClose)
    End Sub

    Public Sub Fill()
        Text = cc.NorlaRix.Net.MailDefaultText.DefaultText
        bClose.Text = cc.My.Texts.Close
        Icon = Global.cc.NorlaRix.My.Resources.Resources.PreferencesIcon
        MailDefaultTextsEditor.Fill()
        LayoutName = "MailDefaultTextsForm"
    End Sub

    Public Sub SetData(Value As cc.NorlaRix.Net.MailDefaultTexts)
        MailDefaultTextsEditor.SetData(Value)
    End Sub

    Private Sub bClose_Click(sender As Object, e As EventArgs) Handles bClose.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
End Namespace
