Namespace cc.NorlaRix.Remoting.Update
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateEditor))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.bProxy = New System.Windows.Forms.Button()
        Me.lbImage = New System.Windows.Forms.Label()
        Me.bUpdate = New System.Windows.Forms.Button()
        Me.bExit = New System.Windows.Forms.Button()
        Me.bBreak = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbDownloadInfo = New System.Windows.Forms.Label()
        Me.lbFileName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.Location = New System.Drawing.Point(57, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 89)
        Me.Label1.TabIndex = 8
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.Location = New System.Drawing.Point(24, 161)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(274, 17)
        Me.CheckBox1.TabIndex = 7
        Me.CheckBox1.Text = "Check automatically for Update"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(24, 200)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(219, 20)
        Me.ProgressBar1.TabIndex = 10
        Me.ProgressBar1.Visible = False
        '
        'LabelProgress
        '
        Me.LabelProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelProgress.ForeColor = System.Drawing.SystemColors.Control
        Me.LabelProgress.Location = New System.Drawing.Point(138, 200)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(68, 20)
        Me.LabelProgress.TabIndex = 11
        Me.LabelProgress.Text = "1,00 / 15 KB"
        Me.LabelProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelProgress.Visible = False
        '
        'bProxy
        '
        Me.bProxy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bProxy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bProxy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bProxy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bProxy.Image = Global.My.Resources.Resources.EditProxy24
        Me.bProxy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bProxy.Location = New System.Drawing.Point(24, 195)
        Me.bProxy.Name = "bProxy"
        Me.bProxy.Size = New System.Drawing.Size(175, 30)
        Me.bProxy.TabIndex = 12
        Me.bProxy.Text = "Edit Proxy settings"
        Me.bProxy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bProxy.UseVisualStyleBackColor = True
        Me.bProxy.Visible = False
        '
        'lbImage
        '
        Me.lbImage.Image = Global.My.Resources.Resources.componentUpdate32
        Me.lbImage.Location = New System.Drawing.Point(8, 8)
        Me.lbImage.Name = "lbImage"
        Me.lbImage.Size = New System.Drawing.Size(48, 48)
        Me.lbImage.TabIndex = 9
        '
        'bUpdate
        '
        Me.bUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bUpdate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bUpdate.Location = New System.Drawing.Point(60, 105)
        Me.bUpdate.Name = "bUpdate"
        Me.bUpdate.Size = New System.Drawing.Size(325, 44)
        Me.bUpdate.TabIndex = 5
        Me.bUpdate.Text = "Search for Update"
        Me.bUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bUpdate.UseVisualStyleBackColor = True
        '
        'bExit
        '
        Me.bExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bExit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bExit.Image = CType(resources.GetObject("bExit.Image"), System.Drawing.Image)
        Me.bExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bExit.Location = New System.Drawing.Point(249, 195)
        Me.bExit.Name = "bExit"
        Me.bExit.Size = New System.Drawing.Size(136, 30)
        Me.bExit.TabIndex = 13
        Me.bExit.Text = "Exit"
        Me.bExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bExit.UseVisualStyleBackColor = True
        '
        'bBreak
        '
        Me.bBreak.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bBreak.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bBreak.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bBreak.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bBreak.Image = CType(resources.GetObject("bBreak.Image"), System.Drawing.Image)
        Me.bBreak.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bBreak.Location = New System.Drawing.Point(249, 195)
        Me.bBreak.Name = "bBreak"
        Me.bBreak.Size = New System.Drawing.Size(136, 30)
        Me.bBreak.TabIndex = 14
        Me.bBreak.Text = "Break"
        Me.bBreak.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bBreak.UseVisualStyleBackColor = True
        Me.bBreak.Visible = False
        '
        'lbDownloadInfo
        '
        Me.lbDownloadInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDownloadInfo.Location = New System.Drawing.Point(25, 228)
        Me.lbDownloadInfo.Name = "lbDownloadInfo"
        Me.lbDownloadInfo.Size = New System.Drawing.Size(382, 13)
        Me.lbDownloadInfo.TabIndex = 15
        Me.lbDownloadInfo.Text = "Info"
        Me.lbDownloadInfo.Visible = False
        '
        'lbFileName
        '
        Me.lbFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbFileName.Location = New System.Drawing.Point(25, 181)
        Me.lbFileName.Name = "lbFileName"
        Me.lbFileName.Size = New System.Drawing.Size(382, 13)
        Me.lbFileName.TabIndex = 16
        Me.lbFileName.Text = "Info"
        Me.lbFileName.Visible = False
        '
        'UpdateEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.lbFileName)
        Me.Controls.Add(Me.lbDownloadInfo)
        Me.Controls.Add(Me.bUpdate)
        Me.Controls.Add(Me.bBreak)
        Me.Controls.Add(Me.bExit)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.bProxy)
        Me.Controls.Add(Me.LabelProgress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbImage)
        Me.Name = "UpdateEditor"
        Me.Size = New System.Drawing.Size(410, 267)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbImage As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents bUpdate As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelProgress As System.Windows.Forms.Label
    Friend WithEvents bProxy As System.Windows.Forms.Button
    Friend WithEvents bExit As System.Windows.Forms.Button
    Friend WithEvents bBreak As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lbDownloadInfo As System.Windows.Forms.Label
    Friend WithEvents lbFileName As System.Windows.Forms.Label

End Class
End Namespace
