Namespace cc.NorlaRix.Remoting.WinService
  ''' <summary>
  ''' Shows the state of a ServiceMaster's service and starts or stops it (ServiceEditor).
  ''' </summary>
  Public Class ServiceForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ServiceEditor1 As New TCP.ServiceEditor
    Friend WithEvents Cancel_Button As New System.Windows.Forms.Button

    Public Sub New()
      ServiceEditor1.Dock = DockStyle.Top
      Cancel_Button.Dock = DockStyle.Bottom
      Cancel_Button.DialogResult = DialogResult.Cancel
      Me.ClientSize = New System.Drawing.Size(ServiceEditor1.Width, ServiceEditor1.Height + 28)
      Me.Controls.AddRange(New System.Windows.Forms.Control() {ServiceEditor1, Cancel_Button})
      Me.CancelButton = Cancel_Button
      Me.FormBorderStyle = FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.StartPosition = FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' Opens the dialog for the master's service.
    ''' </summary>
    Public Sub Fill(ByVal Master As ServiceMaster)
      Me.Text = Master.ServiceName
      Cancel_Button.Text = My.Texts.Close
      ServiceEditor1.Fill()
      ServiceEditor1.SetData(Master.ServiceName)
      Me.ShowDialog()
    End Sub

  End Class
End Namespace
