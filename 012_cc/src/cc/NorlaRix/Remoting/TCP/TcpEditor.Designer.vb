Namespace cc.NorlaRix.Remoting.TCP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TcpEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TcpEditor))
        Me.TextServerName = New System.Windows.Forms.TextBox()
        Me.LabelServer = New System.Windows.Forms.Label()
        Me.TextPort = New System.Windows.Forms.TextBox()
        Me.LabelPort = New System.Windows.Forms.Label()
        Me.bTest = New System.Windows.Forms.Button()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.bServices = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextServerName
        '
        Me.TextServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextServerName.Location = New System.Drawing.Point(143, 28)
        Me.TextServerName.Name = "TextServerName"
        Me.TextServerName.Size = New System.Drawing.Size(172, 20)
        Me.TextServerName.TabIndex = 13
        '
        'LabelServer
        '
        Me.LabelServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelServer.Location = New System.Drawing.Point(12, 21)
        Me.LabelServer.Name = "LabelServer"
        Me.LabelServer.Size = New System.Drawing.Size(125, 32)
        Me.LabelServer.TabIndex = 12
        Me.LabelServer.Text = "IP or Name of the Server"
        Me.LabelServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextPort
        '
        Me.TextPort.Location = New System.Drawing.Point(143, 50)
        Me.TextPort.Name = "TextPort"
        Me.TextPort.Size = New System.Drawing.Size(68, 20)
        Me.TextPort.TabIndex = 15
        '
        'LabelPort
        '
        Me.LabelPort.AutoSize = True
        Me.LabelPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPort.Location = New System.Drawing.Point(12, 53)
        Me.LabelPort.Name = "LabelPort"
        Me.LabelPort.Size = New System.Drawing.Size(66, 13)
        Me.LabelPort.TabIndex = 14
        Me.LabelPort.Text = "Port Number"
        '
        'bTest
        '
        Me.bTest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bTest.Enabled = False
        Me.bTest.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bTest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bTest.Image = Global.My.Resources.Resources.TcpBCConnected24
        Me.bTest.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bTest.Location = New System.Drawing.Point(143, 76)
        Me.bTest.Name = "bTest"
        Me.bTest.Size = New System.Drawing.Size(172, 33)
        Me.bTest.TabIndex = 18
        Me.bTest.Text = "Test connection"
        Me.bTest.UseVisualStyleBackColor = True
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitle.Location = New System.Drawing.Point(3, 2)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(81, 13)
        Me.LabelTitle.TabIndex = 19
        Me.LabelTitle.Text = "TCP Settings"
        '
        'bServices
        '
        Me.bServices.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bServices.BackColor = System.Drawing.SystemColors.Control
        Me.bServices.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bServices.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bServices.Image = CType(resources.GetObject("bServices.Image"), System.Drawing.Image)
        Me.bServices.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bServices.Location = New System.Drawing.Point(143, 115)
        Me.bServices.Name = "bServices"
        Me.bServices.Size = New System.Drawing.Size(172, 32)
        Me.bServices.TabIndex = 63
        Me.bServices.Text = "Services"
        Me.bServices.UseVisualStyleBackColor = False
        Me.bServices.Visible = False
        '
        'TcpEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.bServices)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.bTest)
        Me.Controls.Add(Me.TextPort)
        Me.Controls.Add(Me.LabelPort)
        Me.Controls.Add(Me.TextServerName)
        Me.Controls.Add(Me.LabelServer)
        Me.Name = "TcpEditor"
        Me.Size = New System.Drawing.Size(318, 183)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextServerName As System.Windows.Forms.TextBox
    Friend WithEvents LabelServer As System.Windows.Forms.Label
    Friend WithEvents TextPort As System.Windows.Forms.TextBox
    Friend WithEvents LabelPort As System.Windows.Forms.Label
    Friend WithEvents bTest As System.Windows.Forms.Button
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents bServices As System.Windows.Forms.Button

End Class
End Namespace
