Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputPasswordForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bOk = New System.Windows.Forms.Button
        Me.bCancel = New System.Windows.Forms.Button
        Me.lbInfo = New System.Windows.Forms.Label
        Me.txPassword = New cc.NorlaRix.Control.TextControl
        Me.txPassword2 = New cc.NorlaRix.Control.TextControl
        Me.SuspendLayout()
        '
        'bOk
        '
        Me.bOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOk.Location = New System.Drawing.Point(278, 43)
        Me.bOk.Name = "bOk"
        Me.bOk.Size = New System.Drawing.Size(67, 23)
        Me.bOk.TabIndex = 3
        Me.bOk.Text = "OK"
        '
        'bCancel
        '
        Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Location = New System.Drawing.Point(278, 72)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(67, 23)
        Me.bCancel.TabIndex = 4
        Me.bCancel.Text = "Cancel"
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(250, 64)
        Me.lbInfo.TabIndex = 2
        Me.lbInfo.Text = "Info"
        Me.lbInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txPassword
        '
        Me.txPassword.AllowedChars = Nothing
        Me.txPassword.IsBold = False
        Me.txPassword.IsClearButton = False
        Me.txPassword.IsFieldBold = False
        Me.txPassword.IsFocusHighlightEnabled = False
        Me.txPassword.IsLabelBorder = True
        Me.txPassword.IsLabelOnTop = False
        Me.txPassword.IsPinEnabled = False
        Me.txPassword.IsReadOnly = False
        Me.txPassword.IsUpper = False
        Me.txPassword.Text = "Password"
        Me.txPassword.LabelWidth = 0
        Me.txPassword.Location = New System.Drawing.Point(15, 76)
        Me.txPassword.MaxFieldWidth = 0
        Me.txPassword.MaxTextLen = 0
        Me.txPassword.Name = "txPassword"
        Me.txPassword.Size = New System.Drawing.Size(211, 19)
        Me.txPassword.TabIndex = 0
        '
        'txPassword2
        '
        Me.txPassword2.AllowedChars = Nothing
        Me.txPassword2.IsBold = False
        Me.txPassword2.IsClearButton = False
        Me.txPassword2.IsFieldBold = False
        Me.txPassword2.IsFocusHighlightEnabled = False
        Me.txPassword2.IsLabelBorder = True
        Me.txPassword2.IsLabelOnTop = False
        Me.txPassword2.IsPinEnabled = False
        Me.txPassword2.IsReadOnly = False
        Me.txPassword2.IsUpper = False
        Me.txPassword2.Text = "Repeat password"
        Me.txPassword2.LabelWidth = 120
        Me.txPassword2.Location = New System.Drawing.Point(15, 101)
        Me.txPassword2.MaxFieldWidth = 0
        Me.txPassword2.MaxTextLen = 0
        Me.txPassword2.Name = "txPassword2"
        Me.txPassword2.Size = New System.Drawing.Size(211, 19)
        Me.txPassword2.TabIndex = 1
        Me.txPassword2.Visible = False
        '
        'InputPasswordForm
        '
        Me.AcceptButton = Me.bOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(357, 135)
        Me.Controls.Add(Me.txPassword2)
        Me.Controls.Add(Me.txPassword)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bOk)
        Me.Controls.Add(Me.lbInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InputPasswordForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Number input"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bOk As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents txPassword As TextControl
    Friend WithEvents txPassword2 As TextControl

End Class
End Namespace
