Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelControl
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
        Me.Label = New cc.NorlaRix.Control.LabelField()
        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label.IsBold = False
        Me.Label.IsFontBold = False
        Me.Label.IsLabelBorder = True
        Me.Label.Location = New System.Drawing.Point(0, 0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(200, 20)
        Me.Label.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.Label.TabIndex = 0
        Me.Label.Text = "LabelControl"
        '
        'LabelControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Label)
        Me.Name = "LabelControl"
        Me.Size = New System.Drawing.Size(200, 20)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Label As cc.NorlaRix.Control.LabelField
End Class
End Namespace
