' Wraps an IdentitiesUserEditor in a dialog. Fill sets the icon, caption and button text and fills
' the editor. SetData hands the client to the editor, and the editor's AfterSendMessage is raised
' again by the form.
Imports cc.NorlaRix


Namespace cc.NorlaRix.Remoting.TCP
  Public Class IdentitiesUserForm

#Region "Constructor"

    Public Sub New()

      ' This call is required by the Windows Form Designer.
      Me.InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Fill"

    Public Sub Fill()
      Me.Icon = Global.My.Resources.UsersIcon
      Me.Text = cc.To.Language("Anwender", "Utente", "User")
      Me.Cancel_Button.Text = My.Texts.Close
      Me.IdentitiesUserEditor1.Fill()
    End Sub

#End Region

#Region "Set Data"

    Public Overloads Sub SetData(ByVal ApplicationClient As ApplicationClient)
      Me.IdentitiesUserEditor1.SetData(ApplicationClient)
    End Sub


#End Region

#Region "Buttons"

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
      ' The close button is the only exit here and always reports Cancel.
      DialogResult = DialogResult.Cancel
      Me.Close()
    End Sub

#End Region

#Region "IdentitiesUserEditor Events"

    Private Sub IdentitiesUserForm_AfterSendMessage(ByVal sender As Object, ByVal e As IdentitiesMessageEventArgs) Handles IdentitiesUserEditor1.AfterSendMessage
      ' The form becomes the sender, while the same args object passes through unchanged, keeping
      ' its Recepients and Message.
      RaiseEvent AfterSendMessage(Me, e)
    End Sub

#End Region

#Region "Events"

    Public Event AfterSendMessage(ByVal sender As Object, ByVal e As IdentitiesMessageEventArgs)

#End Region

  End Class

End Namespace
