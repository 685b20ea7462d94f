Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressionForm
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.lbInfo = New System.Windows.Forms.Label
        Me.ProgressControl1 = New cc.NorlaRix.Control.ProgressControl
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(318, 109)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.Visible = False
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbInfo.Location = New System.Drawing.Point(12, 2)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(300, 133)
        Me.lbInfo.TabIndex = 1
        Me.lbInfo.Text = "Info"
        Me.lbInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressControl1
        '
        Me.ProgressControl1.IsBold = False
        Me.ProgressControl1.IsBreakVisible = True
        Me.ProgressControl1.IsLabelBorder = True
        Me.ProgressControl1.IsLabelVisible = False
        Me.ProgressControl1.IsOptimizeSteps = True
        Me.ProgressControl1.IsTextVisible = False
        Me.ProgressControl1.IsVertical = True
        Me.ProgressControl1.Text = "Progression"
        Me.ProgressControl1.LabelWidth = 90
        Me.ProgressControl1.Location = New System.Drawing.Point(15, 138)
        Me.ProgressControl1.MaxFieldWidth = 0
        Me.ProgressControl1.Maximum = 100
        Me.ProgressControl1.Name = "ProgressControl1"
        Me.ProgressControl1.Progression2Relative = New Decimal(New Integer() {4, 0, 0, 0})
        Me.ProgressControl1.Size = New System.Drawing.Size(370, 20)
        Me.ProgressControl1.TabIndex = 67
        Me.ProgressControl1.Value = 0
        Me.ProgressControl1.Visible = False
        '
        'ProgressionForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(397, 178)
        Me.Controls.Add(Me.ProgressControl1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.lbInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progression"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents ProgressControl1 As cc.NorlaRix.Control.ProgressControl
End Class
End Namespace
