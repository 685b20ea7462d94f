Imports cc.NorlaRix.Control.TreeCln

Namespace TreeCln
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CaptionPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Location = New System.Drawing.Point(2, 6)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(35, 13)
        Me.Label.TabIndex = 12
        Me.Label.Text = "Name"
        '
        'CaptionPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Label)
        Me.MinimumSize = New System.Drawing.Size(0, 24)
        Me.Name = "CaptionPanel"
        Me.Size = New System.Drawing.Size(72, 129)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label As System.Windows.Forms.Label
End Class
End Namespace
