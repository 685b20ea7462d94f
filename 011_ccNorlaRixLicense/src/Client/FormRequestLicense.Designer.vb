Namespace Client
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRequestLicense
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
        Me.EditRequestLicense1 = New cc.NorlaRix.License.Design.EditRequestLicense
        Me.SuspendLayout()
        '
        'EditRequestLicense1
        '
        Me.EditRequestLicense1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditRequestLicense1.Location = New System.Drawing.Point(0, 0)
        Me.EditRequestLicense1.Name = "EditRequestLicense1"
        Me.EditRequestLicense1.Size = New System.Drawing.Size(600, 340)
        Me.EditRequestLicense1.TabIndex = 0
        '
        'FormRequestLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(600, 340)
        Me.Controls.Add(Me.EditRequestLicense1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRequestLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditRequestLicense1 As cc.NorlaRix.License.Design.EditRequestLicense
End Class
End Namespace
