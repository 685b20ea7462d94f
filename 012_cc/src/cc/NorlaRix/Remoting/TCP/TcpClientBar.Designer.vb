Namespace cc.NorlaRix.Remoting.TCP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TcpClientBar
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.lbConnImage = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lbText = New System.Windows.Forms.Label
        Me.lbLightImage = New System.Windows.Forms.Label
        Me.btRun = New System.Windows.Forms.Button
        Me.btSettings = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbConnImage
        '
        Me.lbConnImage.Image = Global.My.Resources.Resources.TcpError24
        Me.lbConnImage.Location = New System.Drawing.Point(0, 0)
        Me.lbConnImage.Name = "lbConnImage"
        Me.lbConnImage.Size = New System.Drawing.Size(26, 26)
        Me.lbConnImage.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(28, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 22)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 2
        Me.ProgressBar1.Visible = False
        '
        'lbText
        '
        Me.lbText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbText.Location = New System.Drawing.Point(28, -2)
        Me.lbText.Name = "lbText"
        Me.lbText.Size = New System.Drawing.Size(79, 26)
        Me.lbText.TabIndex = 3
        Me.lbText.Text = "disconnected"
        Me.lbText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbText.Visible = False
        '
        'lbLightImage
        '
        Me.lbLightImage.Image = Global.My.Resources.Resources.AmpelRed24
        Me.lbLightImage.Location = New System.Drawing.Point(130, 0)
        Me.lbLightImage.Name = "lbLightImage"
        Me.lbLightImage.Size = New System.Drawing.Size(26, 26)
        Me.lbLightImage.TabIndex = 4
        '
        'btRun
        '
        Me.btRun.Enabled = False
        Me.btRun.FlatAppearance.BorderSize = 0
        Me.btRun.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btRun.Image = Global.My.Resources.Resources.Run24
        Me.btRun.Location = New System.Drawing.Point(102, -1)
        Me.btRun.Name = "btRun"
        Me.btRun.Size = New System.Drawing.Size(26, 26)
        Me.btRun.TabIndex = 5
        Me.btRun.UseVisualStyleBackColor = True
        Me.btRun.Visible = False
        '
        'btSettings
        '
        Me.btSettings.Enabled = False
        Me.btSettings.FlatAppearance.BorderSize = 0
        Me.btSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btSettings.Image = Global.My.Resources.Resources.TcpSettings24
        Me.btSettings.Location = New System.Drawing.Point(212, 0)
        Me.btSettings.Name = "btSettings"
        Me.btSettings.Size = New System.Drawing.Size(26, 26)
        Me.btSettings.TabIndex = 6
        Me.btSettings.UseVisualStyleBackColor = True
        Me.btSettings.Visible = False
        '
        'TcpClientBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.lbConnImage)
        Me.Controls.Add(Me.btSettings)
        Me.Controls.Add(Me.btRun)
        Me.Controls.Add(Me.lbLightImage)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lbText)
        Me.Name = "TcpClientBar"
        Me.Size = New System.Drawing.Size(585, 28)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbConnImage As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lbText As System.Windows.Forms.Label
    Friend WithEvents lbLightImage As System.Windows.Forms.Label
    Friend WithEvents btRun As System.Windows.Forms.Button
    Friend WithEvents btSettings As System.Windows.Forms.Button

End Class
End Namespace
