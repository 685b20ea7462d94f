Namespace cc.NorlaRix.Remoting.TCP
  ''' <summary>
  ''' Dialog around a TcpEditor with OK and Cancel (TcpMaster.Edit).
  ''' </summary>
  Public Class TcpForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TcpEditor1 As New TcpEditor
    Friend WithEvents OK_Button As New System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As New System.Windows.Forms.Button

    Public Sub New()
      TcpEditor1.Dock = DockStyle.Top
      OK_Button.SetBounds(136, 192, 88, 24)
      Cancel_Button.SetBounds(228, 192, 88, 24)
      Cancel_Button.DialogResult = DialogResult.Cancel
      Me.ClientSize = New System.Drawing.Size(322, 222)
      Me.Controls.AddRange(New System.Windows.Forms.Control() {OK_Button, Cancel_Button, TcpEditor1})
      Me.AcceptButton = OK_Button
      Me.CancelButton = Cancel_Button
      Me.FormBorderStyle = FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.ShowInTaskbar = False
      Me.StartPosition = FormStartPosition.CenterParent
    End Sub

    Public Sub Fill()
      Me.Text = TcpMaster.ShortCutText
      OK_Button.Text = My.Texts.OK
      Cancel_Button.Text = My.Texts.Cancel
      TcpEditor1.Fill()
    End Sub

    Public Sub SetData(ByVal Settings As TcpSettings)
      TcpEditor1.SetData(Settings)
    End Sub

    Public Sub GetData(ByVal Settings As TcpSettings)
      TcpEditor1.GetData(Settings)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
      If TcpEditor1.Validate() Then
        Me.DialogResult = DialogResult.OK
        Me.Close()
      End If
    End Sub

  End Class
End Namespace
