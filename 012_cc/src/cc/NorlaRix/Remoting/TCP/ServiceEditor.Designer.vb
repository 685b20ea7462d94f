Namespace cc.NorlaRix.Remoting.TCP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServiceEditor
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.bStop = New System.Windows.Forms.RadioButton
    Me.bStart = New System.Windows.Forms.RadioButton
    Me.Label1 = New System.Windows.Forms.Label
    Me.bServices = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'bStop
    '
    Me.bStop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.bStop.Appearance = System.Windows.Forms.Appearance.Button
    Me.bStop.BackColor = System.Drawing.Color.Transparent
    Me.bStop.Image = Global.My.Resources.Resources.ServiceStop24
    Me.bStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.bStop.Location = New System.Drawing.Point(2, 57)
    Me.bStop.Name = "bStop"
    Me.bStop.Size = New System.Drawing.Size(116, 32)
    Me.bStop.TabIndex = 60
    Me.bStop.Text = "Stop Service"
    Me.bStop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.bStop.UseVisualStyleBackColor = False
    '
    'bStart
    '
    Me.bStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.bStart.Appearance = System.Windows.Forms.Appearance.Button
    Me.bStart.BackColor = System.Drawing.Color.Transparent
    Me.bStart.Image = Global.My.Resources.Resources.ServiceRun24
    Me.bStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.bStart.Location = New System.Drawing.Point(2, 19)
    Me.bStart.Name = "bStart"
    Me.bStart.Size = New System.Drawing.Size(116, 32)
    Me.bStart.TabIndex = 59
    Me.bStart.Text = "Start Service"
    Me.bStart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.bStart.UseVisualStyleBackColor = False
    '
    'Label1
    '
    Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label1.BackColor = System.Drawing.Color.Transparent
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(3, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(215, 16)
    Me.Label1.TabIndex = 58
    Me.Label1.Text = "Service Status:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'bServices
    '
    Me.bServices.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.bServices.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
    Me.bServices.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.bServices.Image = Global.My.Resources.Resources.Services24
    Me.bServices.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.bServices.Location = New System.Drawing.Point(124, 19)
    Me.bServices.Name = "bServices"
    Me.bServices.Size = New System.Drawing.Size(94, 32)
    Me.bServices.TabIndex = 61
    Me.bServices.Text = "Services"
    Me.bServices.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.bServices.UseVisualStyleBackColor = True
    '
    'ServiceEditor
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.Controls.Add(Me.bServices)
    Me.Controls.Add(Me.bStop)
    Me.Controls.Add(Me.bStart)
    Me.Controls.Add(Me.Label1)
    Me.Name = "ServiceEditor"
    Me.Size = New System.Drawing.Size(221, 98)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents bStop As System.Windows.Forms.RadioButton
  Friend WithEvents bStart As System.Windows.Forms.RadioButton
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents bServices As System.Windows.Forms.Button

End Class
End Namespace
