Namespace Bars
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressStepBar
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
        Me.ProgressBar1 = New ProgressBar()
        Me.ProgressStepBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.AutoHide = False
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 10)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.ProgressBarList = Nothing
        Me.ProgressBar1.Size = New System.Drawing.Size(506, 10)
        Me.ProgressBar1.TabIndex = 0
        '
        'ProgressStepBar1
        '
        Me.ProgressStepBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgressStepBar1.Location = New System.Drawing.Point(0, 0)
        Me.ProgressStepBar1.Name = "ProgressStepBar1"
        Me.ProgressStepBar1.Size = New System.Drawing.Size(506, 10)
        Me.ProgressStepBar1.TabIndex = 1
        '
        'ProgressStepBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ProgressStepBar1)
        Me.Name = "ProgressStepBar"
        Me.Size = New System.Drawing.Size(506, 20)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents ProgressStepBar1 As System.Windows.Forms.ProgressBar
End Class
End Namespace
