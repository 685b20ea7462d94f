Namespace Client
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLogin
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
        Me.lbUserId = New System.Windows.Forms.Label
        Me.txUserId = New System.Windows.Forms.TextBox
        Me.lbPassword = New System.Windows.Forms.Label
        Me.txPassword = New System.Windows.Forms.TextBox
        Me.chKeepPW = New System.Windows.Forms.CheckBox
        Me.bOK = New DevComponents.DotNetBar.ButtonX
        Me.bCancel = New DevComponents.DotNetBar.ButtonX
        Me.SuspendLayout()
        '
        'lbUserId
        '
        Me.lbUserId.Location = New System.Drawing.Point(12, 15)
        Me.lbUserId.Name = "lbUserId"
        Me.lbUserId.Size = New System.Drawing.Size(100, 20)
        Me.lbUserId.TabIndex = 0
        Me.lbUserId.Text = "User"
        '
        'txUserId
        '
        Me.txUserId.Location = New System.Drawing.Point(118, 12)
        Me.txUserId.Name = "txUserId"
        Me.txUserId.Size = New System.Drawing.Size(200, 20)
        Me.txUserId.TabIndex = 1
        '
        'lbPassword
        '
        Me.lbPassword.Location = New System.Drawing.Point(12, 45)
        Me.lbPassword.Name = "lbPassword"
        Me.lbPassword.Size = New System.Drawing.Size(100, 20)
        Me.lbPassword.TabIndex = 2
        Me.lbPassword.Text = "Password"
        '
        'txPassword
        '
        Me.txPassword.Location = New System.Drawing.Point(118, 42)
        Me.txPassword.Name = "txPassword"
        Me.txPassword.Size = New System.Drawing.Size(200, 20)
        Me.txPassword.TabIndex = 3
        Me.txPassword.UseSystemPasswordChar = True
        '
        'chKeepPW
        '
        Me.chKeepPW.Location = New System.Drawing.Point(118, 70)
        Me.chKeepPW.Name = "chKeepPW"
        Me.chKeepPW.Size = New System.Drawing.Size(200, 20)
        Me.chKeepPW.TabIndex = 4
        Me.chKeepPW.Text = "Keep the password"
        '
        'bOK
        '
        Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOK.Location = New System.Drawing.Point(118, 100)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(97, 26)
        Me.bOK.TabIndex = 5
        Me.bOK.Text = "Login"
        '
        'bCancel
        '
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Location = New System.Drawing.Point(221, 100)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(97, 26)
        Me.bCancel.TabIndex = 6
        Me.bCancel.Text = "Cancel"
        '
        'FormLogin
        '
        Me.AcceptButton = Me.bOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(332, 138)
        Me.Controls.Add(Me.lbUserId)
        Me.Controls.Add(Me.txUserId)
        Me.Controls.Add(Me.lbPassword)
        Me.Controls.Add(Me.txPassword)
        Me.Controls.Add(Me.chKeepPW)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.bCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLogin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbUserId As System.Windows.Forms.Label
    Friend WithEvents txUserId As System.Windows.Forms.TextBox
    Friend WithEvents lbPassword As System.Windows.Forms.Label
    Friend WithEvents txPassword As System.Windows.Forms.TextBox
    Friend WithEvents chKeepPW As System.Windows.Forms.CheckBox
    Friend WithEvents bOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents bCancel As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
