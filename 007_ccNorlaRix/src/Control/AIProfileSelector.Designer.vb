Imports DevComponents.DotNetBar
Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AIProfileSelector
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AIProfileSelector))
        Me.bExecute = New DCButtonX()
        Me.lbInfo = New DevComponents.DotNetBar.LabelX()
        Me.lbSettings = New DevComponents.DotNetBar.LabelX()
        Me.panelRight = New System.Windows.Forms.Panel()
        Me.lbAppInfo = New DevComponents.DotNetBar.LabelX()
        Me.panelMAPayment = New System.Windows.Forms.Panel()
        Me.lbMAPayment = New DevComponents.DotNetBar.LabelX()
        Me.panelAIPayment = New System.Windows.Forms.Panel()
        Me.lbPayment = New DevComponents.DotNetBar.LabelX()
        Me.panelLicense = New System.Windows.Forms.Panel()
        Me.lbLicense = New DevComponents.DotNetBar.LabelX()
        Me.lbUpdate = New DevComponents.DotNetBar.LabelX()
        Me.lbAIModel = New DevComponents.DotNetBar.LabelX()
        Me.lbSpace = New DevComponents.DotNetBar.LabelX()
        Me.panelTemplesTop = New System.Windows.Forms.Panel()
        Me.bSaveAs = New DevComponents.DotNetBar.ButtonX()
        Me.bOpen = New DevComponents.DotNetBar.ButtonX()
        Me.AIProfilesControl = New cc.NorlaRix.Control.AIProfilesControl()
        Me.panelRight.SuspendLayout()
        Me.panelTemplesTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'bExecute
        '
        Me.bExecute.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bExecute.BackColor = System.Drawing.Color.Yellow
        Me.bExecute.BorderColor = System.Drawing.Color.Empty
        Me.bExecute.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.bExecute.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bExecute.Image = Global.cc.NorlaRix.My.Resources.Resources.Profile32is
        Me.bExecute.ImagePredefined = DCButtonX.PredefinedImages.None
        Me.bExecute.ImageTextSpacing = 2
        Me.bExecute.IsBold = True
        Me.bExecute.IsBorder = False
        Me.bExecute.Location = New System.Drawing.Point(501, 0)
        Me.bExecute.Name = "bExecute"
        Me.bExecute.Size = New System.Drawing.Size(109, 38)
        Me.bExecute.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.bExecute.StyleType = DCButtonX.StyleTypes.Image
        Me.bExecute.TabIndex = 2
        Me.bExecute.Text = "Profile"
        Me.bExecute.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.lbInfo.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbInfo.BackgroundStyle.BorderLeftColor = System.Drawing.SystemColors.ButtonShadow
        Me.lbInfo.BackgroundStyle.BorderLeftWidth = 1
        Me.lbInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbInfo.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.lbInfo.Location = New System.Drawing.Point(610, 0)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.PaddingLeft = 6
        Me.lbInfo.Size = New System.Drawing.Size(646, 38)
        Me.lbInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.lbInfo.TabIndex = 3
        Me.lbInfo.Text = "Info"
        Me.lbInfo.WordWrap = True
        '
        'lbSettings
        '
        Me.lbSettings.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbSettings.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbSettings.BackgroundStyle.BorderTopWidth = 1
        Me.lbSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbSettings.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbSettings.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbSettings.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbSettings.Image = Global.cc.NorlaRix.My.Resources.Resources.AiSetting24is
        Me.lbSettings.ImageTextSpacing = 12
        Me.lbSettings.Location = New System.Drawing.Point(0, 96)
        Me.lbSettings.Name = "lbSettings"
        Me.lbSettings.Size = New System.Drawing.Size(757, 48)
        Me.lbSettings.TabIndex = 1
        Me.lbSettings.Text = "<b>Settings</b> - Set Language, temperature and other"
        '
        'panelRight
        '
        Me.panelRight.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelRight.Controls.Add(Me.lbAppInfo)
        Me.panelRight.Controls.Add(Me.panelMAPayment)
        Me.panelRight.Controls.Add(Me.lbMAPayment)
        Me.panelRight.Controls.Add(Me.panelAIPayment)
        Me.panelRight.Controls.Add(Me.lbPayment)
        Me.panelRight.Controls.Add(Me.panelLicense)
        Me.panelRight.Controls.Add(Me.lbLicense)
        Me.panelRight.Controls.Add(Me.lbUpdate)
        Me.panelRight.Controls.Add(Me.lbSettings)
        Me.panelRight.Controls.Add(Me.lbAIModel)
        Me.panelRight.Controls.Add(Me.lbSpace)
        Me.panelRight.Location = New System.Drawing.Point(500, 80)
        Me.panelRight.Name = "panelRight"
        Me.panelRight.Size = New System.Drawing.Size(757, 680)
        Me.panelRight.TabIndex = 0
        '
        'lbAppInfo
        '
        Me.lbAppInfo.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbAppInfo.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbAppInfo.BackgroundStyle.BorderTopWidth = 1
        Me.lbAppInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbAppInfo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbAppInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbAppInfo.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbAppInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbAppInfo.Image = Global.cc.NorlaRix.My.Resources.Resources.Question24is
        Me.lbAppInfo.ImageTextSpacing = 12
        Me.lbAppInfo.Location = New System.Drawing.Point(0, 381)
        Me.lbAppInfo.Name = "lbAppInfo"
        Me.lbAppInfo.Size = New System.Drawing.Size(757, 48)
        Me.lbAppInfo.TabIndex = 5
        Me.lbAppInfo.Text = resources.GetString("lbAppInfo.Text")
        '
        'panelMAPayment
        '
        Me.panelMAPayment.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.panelMAPayment.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelMAPayment.Location = New System.Drawing.Point(0, 366)
        Me.panelMAPayment.Name = "panelMAPayment"
        Me.panelMAPayment.Size = New System.Drawing.Size(757, 15)
        Me.panelMAPayment.TabIndex = 8
        Me.panelMAPayment.Visible = False
        '
        'lbMAPayment
        '
        Me.lbMAPayment.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbMAPayment.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbMAPayment.BackgroundStyle.BorderTopWidth = 1
        Me.lbMAPayment.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbMAPayment.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbMAPayment.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbMAPayment.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbMAPayment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbMAPayment.Image = Global.cc.NorlaRix.My.Resources.Resources.Payment24is
        Me.lbMAPayment.ImageTextSpacing = 12
        Me.lbMAPayment.Location = New System.Drawing.Point(0, 318)
        Me.lbMAPayment.Name = "lbMAPayment"
        Me.lbMAPayment.Size = New System.Drawing.Size(757, 48)
        Me.lbMAPayment.TabIndex = 7
        Me.lbMAPayment.Text = "<b>Receive</b> - register payment"
        '
        'panelAIPayment
        '
        Me.panelAIPayment.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.panelAIPayment.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelAIPayment.Location = New System.Drawing.Point(0, 303)
        Me.panelAIPayment.Name = "panelAIPayment"
        Me.panelAIPayment.Size = New System.Drawing.Size(757, 15)
        Me.panelAIPayment.TabIndex = 9
        Me.panelAIPayment.Visible = False
        '
        'lbPayment
        '
        Me.lbPayment.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbPayment.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbPayment.BackgroundStyle.BorderTopWidth = 1
        Me.lbPayment.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbPayment.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbPayment.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbPayment.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbPayment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbPayment.Image = Global.cc.NorlaRix.My.Resources.Resources.Payment24inv
        Me.lbPayment.ImageTextSpacing = 12
        Me.lbPayment.Location = New System.Drawing.Point(0, 255)
        Me.lbPayment.Name = "lbPayment"
        Me.lbPayment.Size = New System.Drawing.Size(757, 48)
        Me.lbPayment.TabIndex = 4
        Me.lbPayment.Text = "<b>Payment</b> - Insert payment"
        '
        'panelLicense
        '
        Me.panelLicense.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.panelLicense.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelLicense.Location = New System.Drawing.Point(0, 240)
        Me.panelLicense.Name = "panelLicense"
        Me.panelLicense.Size = New System.Drawing.Size(757, 15)
        Me.panelLicense.TabIndex = 10
        Me.panelLicense.Visible = False
        '
        'lbLicense
        '
        Me.lbLicense.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbLicense.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbLicense.BackgroundStyle.BorderTopWidth = 1
        Me.lbLicense.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbLicense.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbLicense.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbLicense.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbLicense.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbLicense.Image = Global.cc.NorlaRix.My.Resources.Resources.License24half
        Me.lbLicense.ImageTextSpacing = 12
        Me.lbLicense.Location = New System.Drawing.Point(0, 192)
        Me.lbLicense.Name = "lbLicense"
        Me.lbLicense.Size = New System.Drawing.Size(757, 48)
        Me.lbLicense.TabIndex = 3
        Me.lbLicense.Text = "<b>License</b> - Temporary Demo License"
        '
        'lbUpdate
        '
        Me.lbUpdate.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbUpdate.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbUpdate.BackgroundStyle.BorderTopWidth = 1
        Me.lbUpdate.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbUpdate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbUpdate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbUpdate.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbUpdate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbUpdate.Image = Global.cc.NorlaRix.My.Resources.Resources.Download24half
        Me.lbUpdate.ImageTextSpacing = 12
        Me.lbUpdate.Location = New System.Drawing.Point(0, 144)
        Me.lbUpdate.Name = "lbUpdate"
        Me.lbUpdate.Size = New System.Drawing.Size(757, 48)
        Me.lbUpdate.TabIndex = 2
        Me.lbUpdate.Text = "<b>Update</b> - Download and install the last programm update"
        '
        'lbAIModel
        '
        Me.lbAIModel.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbAIModel.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbAIModel.BackgroundStyle.BorderTopWidth = 1
        Me.lbAIModel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbAIModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbAIModel.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbAIModel.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbAIModel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbAIModel.Image = Global.cc.NorlaRix.My.Resources.Resources.Icon24is
        Me.lbAIModel.ImageTextSpacing = 12
        Me.lbAIModel.Location = New System.Drawing.Point(0, 48)
        Me.lbAIModel.Name = "lbAIModel"
        Me.lbAIModel.Size = New System.Drawing.Size(757, 48)
        Me.lbAIModel.TabIndex = 6
        Me.lbAIModel.Text = "<b>AI Model</b> - OpenAI GPT-4" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br></br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Training<br></br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Tokens<br></br>"
        '
        'lbSpace
        '
        Me.lbSpace.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbSpace.BackgroundStyle.BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lbSpace.BackgroundStyle.BorderTopWidth = 1
        Me.lbSpace.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbSpace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbSpace.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbSpace.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbSpace.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbSpace.ImageTextSpacing = 12
        Me.lbSpace.Location = New System.Drawing.Point(0, 0)
        Me.lbSpace.Name = "lbSpace"
        Me.lbSpace.Size = New System.Drawing.Size(757, 48)
        Me.lbSpace.TabIndex = 0
        '
        'panelTemplesTop
        '
        Me.panelTemplesTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.panelTemplesTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelTemplesTop.Controls.Add(Me.bSaveAs)
        Me.panelTemplesTop.Controls.Add(Me.bOpen)
        Me.panelTemplesTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTemplesTop.Name = "panelTemplesTop"
        Me.panelTemplesTop.Size = New System.Drawing.Size(500, 39)
        Me.panelTemplesTop.TabIndex = 0
        '
        'bSaveAs
        '
        Me.bSaveAs.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bSaveAs.BackColor = System.Drawing.Color.Transparent
        Me.bSaveAs.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.bSaveAs.HoverImage = Global.cc.NorlaRix.My.Resources.Resources.folder_into16i
        Me.bSaveAs.Image = Global.cc.NorlaRix.My.Resources.Resources.folder_into16ih
        Me.bSaveAs.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bSaveAs.Location = New System.Drawing.Point(456, 5)
        Me.bSaveAs.Name = "bSaveAs"
        Me.bSaveAs.Size = New System.Drawing.Size(36, 29)
        Me.bSaveAs.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.bSaveAs.TabIndex = 1
        '
        'bOpen
        '
        Me.bOpen.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bOpen.BackColor = System.Drawing.Color.Transparent
        Me.bOpen.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.bOpen.HoverImage = Global.cc.NorlaRix.My.Resources.Resources.folder_out16i
        Me.bOpen.Image = Global.cc.NorlaRix.My.Resources.Resources.folder_out16ih
        Me.bOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bOpen.Location = New System.Drawing.Point(414, 5)
        Me.bOpen.Name = "bOpen"
        Me.bOpen.Size = New System.Drawing.Size(36, 29)
        Me.bOpen.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.bOpen.TabIndex = 0
        '
        'AIProfilesControl
        '
        Me.AIProfilesControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AIProfilesControl.Location = New System.Drawing.Point(0, 37)
        Me.AIProfilesControl.Name = "AIProfilesControl"
        Me.AIProfilesControl.Size = New System.Drawing.Size(500, 723)
        Me.AIProfilesControl.TabIndex = 1
        '
        'AIProfileSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panelTemplesTop)
        Me.Controls.Add(Me.panelRight)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.bExecute)
        Me.Controls.Add(Me.AIProfilesControl)
        Me.Name = "AIProfileSelector"
        Me.Size = New System.Drawing.Size(1257, 760)
        Me.panelRight.ResumeLayout(False)
        Me.panelTemplesTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AIProfilesControl As AIProfilesControl
    Friend WithEvents bExecute As DCButtonX
    Friend WithEvents lbInfo As DevComponents.DotNetBar.LabelX
    Friend WithEvents lbSettings As DevComponents.DotNetBar.LabelX
    Friend WithEvents panelRight As Panel
    Friend WithEvents lbAppInfo As LabelX
    Friend WithEvents lbUpdate As LabelX
    Friend WithEvents lbSpace As LabelX
    Friend WithEvents panelTemplesTop As Panel
    Public WithEvents bOpen As ButtonX
    Public WithEvents bSaveAs As ButtonX
    Friend WithEvents lbLicense As LabelX
    Friend WithEvents lbPayment As LabelX
    Friend WithEvents lbAIModel As LabelX
    Friend WithEvents lbMAPayment As LabelX
    Friend WithEvents panelMAPayment As Panel
    Friend WithEvents panelAIPayment As Panel
    Friend WithEvents panelLicense As Panel
End Class
End Namespace
