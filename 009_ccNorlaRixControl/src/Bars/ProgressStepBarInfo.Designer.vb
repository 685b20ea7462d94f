Namespace Bars
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ProgressStepBarInfo
    Inherits cc.NorlaRix.Control.Bars.ProgressBarInfo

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
        Me.LabelStep = New System.Windows.Forms.Label()
        Me.LabelStep1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelStep
        '
        Me.LabelStep.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelStep.ForeColor = System.Drawing.SystemColors.Window
        Me.LabelStep.Location = New System.Drawing.Point(286, 0)
        Me.LabelStep.Name = "LabelStep"
        Me.LabelStep.Size = New System.Drawing.Size(68, 14)
        Me.LabelStep.TabIndex = 23
        Me.LabelStep.Text = "Step"
        Me.LabelStep.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelStep1
        '
        Me.LabelStep1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStep1.ForeColor = System.Drawing.SystemColors.Window
        Me.LabelStep1.Location = New System.Drawing.Point(286, 15)
        Me.LabelStep1.Name = "LabelStep1"
        Me.LabelStep1.Size = New System.Drawing.Size(68, 29)
        Me.LabelStep1.TabIndex = 24
        Me.LabelStep1.Text = "1/10"
        Me.LabelStep1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressStepBarInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.LabelStep1)
        Me.Controls.Add(Me.LabelStep)
        Me.Name = "ProgressStepBarInfo"
        Me.Size = New System.Drawing.Size(398, 47)
        Me.Controls.SetChildIndex(Me.LabelStep, 0)
        Me.Controls.SetChildIndex(Me.LabelStep1, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelStep As System.Windows.Forms.Label
    Friend WithEvents LabelStep1 As System.Windows.Forms.Label
End Class
End Namespace
