Imports cc.NorlaRix.AI

Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AIChatEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.AIChatEntrysEditor = New cc.NorlaRix.Control.AIChatEntrysEditor()
        Me.SuspendLayout()
        '
        'AIChatEntrysEditor
        '
        Me.AIChatEntrysEditor.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.AIChatEntrysEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AIChatEntrysEditor.Location = New System.Drawing.Point(0, 0)
        Me.AIChatEntrysEditor.Name = "AIChatEntrysEditor"
        Me.AIChatEntrysEditor.Size = New System.Drawing.Size(1257, 760)
        Me.AIChatEntrysEditor.TabIndex = 0
        Me.AIChatEntrysEditor.Visible = False
        '
        'AIChatEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.Controls.Add(Me.AIChatEntrysEditor)
        Me.Name = "AIChatEditor"
        Me.Size = New System.Drawing.Size(1257, 760)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AIChatEntrysEditor As AIChatEntrysEditor
End Class
End Namespace
