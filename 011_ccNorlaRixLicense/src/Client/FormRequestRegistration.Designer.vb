Namespace Client
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRequestRegistration
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EditRequestRegistration1 = New cc.NorlaRix.License.Design.EditRequestRegistration
        Me.SuspendLayout()
        '
        'EditRequestRegistration1
        '
        Me.EditRequestRegistration1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditRequestRegistration1.Location = New System.Drawing.Point(0, 0)
        Me.EditRequestRegistration1.Name = "EditRequestRegistration1"
        Me.EditRequestRegistration1.Size = New System.Drawing.Size(600, 330)
        Me.EditRequestRegistration1.TabIndex = 0
        '
        'FormRequestRegistration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(600, 330)
        Me.Controls.Add(Me.EditRequestRegistration1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRequestRegistration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Registration"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditRequestRegistration1 As cc.NorlaRix.License.Design.EditRequestRegistration
End Class
End Namespace
