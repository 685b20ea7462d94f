Namespace Control.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MailTextForm
    Inherits Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bOk = New System.Windows.Forms.Button()
        Me.bCancel = New System.Windows.Forms.Button()
        Me.MailDefaultTextEditor1 = New MailDefaultTextEditor()
        Me.SuspendLayout()
        '
        'bOk
        '
        Me.bOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOk.Enabled = False
        Me.bOk.Location = New System.Drawing.Point(771, 559)
        Me.bOk.Margin = New System.Windows.Forms.Padding(0)
        Me.bOk.Name = "bOk"
        Me.bOk.Size = New System.Drawing.Size(92, 30)
        Me.bOk.TabIndex = 2
        Me.bOk.Text = "OK"
        Me.bOk.UseVisualStyleBackColor = True
        '
        'bCancel
        '
        Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCancel.Location = New System.Drawing.Point(863, 559)
        Me.bCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(92, 30)
        Me.bCancel.TabIndex = 1
        Me.bCancel.Text = "Cancel"
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'MailDefaultTextEditor1
        '
        Me.MailDefaultTextEditor1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MailDefaultTextEditor1.IsReadOnly = False
        Me.MailDefaultTextEditor1.Location = New System.Drawing.Point(6, 6)
        Me.MailDefaultTextEditor1.Margin = New System.Windows.Forms.Padding(0)
        Me.MailDefaultTextEditor1.Name = "MailDefaultTextEditor1"
        Me.MailDefaultTextEditor1.Size = New System.Drawing.Size(949, 541)
        Me.MailDefaultTextEditor1.TabIndex = 0
        '
        'MailTextForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(964, 601)
        Me.Controls.Add(Me.MailDefaultTextEditor1)
        Me.Controls.Add(Me.bOk)
        Me.Controls.Add(Me.bCancel)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimizeBox = False
        Me.Name = "MailTextForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MailDefaultText"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bOk As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents MailDefaultTextEditor1 As MailDefaultTextEditor

End Class
End Namespace
