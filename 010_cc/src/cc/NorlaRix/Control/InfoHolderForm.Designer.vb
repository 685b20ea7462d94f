Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfoHolderForm
    Inherits Form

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
        Me.txText = New DevComponents.DotNetBar.LabelX()
        Me.bClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txText
        '
        Me.txText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txText.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txText.BackgroundStyle.TextColor = System.Drawing.SystemColors.ControlText
        Me.txText.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txText.Location = New System.Drawing.Point(7, 7)
        Me.txText.Name = "txText"
        Me.txText.Size = New System.Drawing.Size(734, 464)
        Me.txText.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.txText.TabIndex = 0
        Me.txText.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'bClose
        '
        Me.bClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bClose.Location = New System.Drawing.Point(607, 477)
        Me.bClose.Name = "bClose"
        Me.bClose.Size = New System.Drawing.Size(120, 32)
        Me.bClose.TabIndex = 1
        Me.bClose.Text = "Close"
        Me.bClose.UseVisualStyleBackColor = True
        '
        'InfoHolderForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bClose
        Me.ClientSize = New System.Drawing.Size(744, 513)
        Me.Controls.Add(Me.bClose)
        Me.Controls.Add(Me.txText)
        Me.MinimizeBox = False
        Me.Name = "InfoHolderForm"
        Me.ShowIcon = False
        Me.Text = "Info"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txText As DevComponents.DotNetBar.LabelX
    Friend WithEvents bClose As System.Windows.Forms.Button

End Class
End Namespace
