Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrivacy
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
        Me.txPrivacy = New System.Windows.Forms.TextBox
        Me.bClose = New DevComponents.DotNetBar.ButtonX
        Me.SuspendLayout()
        '
        'txPrivacy
        '
        Me.txPrivacy.BackColor = System.Drawing.SystemColors.Window
        Me.txPrivacy.Location = New System.Drawing.Point(12, 12)
        Me.txPrivacy.Multiline = True
        Me.txPrivacy.Name = "txPrivacy"
        Me.txPrivacy.ReadOnly = True
        Me.txPrivacy.Size = New System.Drawing.Size(436, 180)
        Me.txPrivacy.TabIndex = 0
        '
        'bClose
        '
        Me.bClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bClose.Location = New System.Drawing.Point(328, 204)
        Me.bClose.Name = "bClose"
        Me.bClose.Size = New System.Drawing.Size(120, 26)
        Me.bClose.TabIndex = 1
        Me.bClose.Text = "Close"
        '
        'FormPrivacy
        '
        Me.AcceptButton = Me.bClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.bClose
        Me.ClientSize = New System.Drawing.Size(460, 242)
        Me.Controls.Add(Me.txPrivacy)
        Me.Controls.Add(Me.bClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPrivacy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Privacy statement"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txPrivacy As System.Windows.Forms.TextBox
    Friend WithEvents bClose As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
