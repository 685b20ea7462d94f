Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AIProposeEditor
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
        Me.txPrompt = New cc.NorlaRix.Control.MultiLineControl()
        Me.bExecute = New DCButtonX()
        Me.lbInfo = New DevComponents.DotNetBar.LabelX()
        Me.bClear = New DevComponents.DotNetBar.ButtonX()
        Me.bPastePaste = New DevComponents.DotNetBar.ButtonX()
        Me.AiTemplatesControl = New cc.NorlaRix.Control.AITemplatesControl()
        Me.bCopy = New DevComponents.DotNetBar.ButtonX()
        Me.panelTemplesTop = New System.Windows.Forms.Panel()
        Me.bSaveAs = New DevComponents.DotNetBar.ButtonX()
        Me.bOpen = New DevComponents.DotNetBar.ButtonX()
        Me.panelTemplesTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'txPrompt
        '
        Me.txPrompt.AllowedChars = Nothing
        Me.txPrompt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txPrompt.IsBold = False
        Me.txPrompt.IsClearable = True
        Me.txPrompt.IsClearButton = False
        Me.txPrompt.IsFieldBold = False
        Me.txPrompt.IsFocusHighlightEnabled = False
        Me.txPrompt.IsLabelBorder = True
        Me.txPrompt.IsLabelOnTop = False
        Me.txPrompt.IsPinEnabled = False
        Me.txPrompt.IsReadOnly = False
        Me.txPrompt.IsUpper = False
        Me.txPrompt.LabelText = "MultiLine"
        Me.txPrompt.LabelWidth = 0
        Me.txPrompt.Location = New System.Drawing.Point(500, 40)
        Me.txPrompt.MaxFieldWidth = 0
        Me.txPrompt.MaxTextLen = 32767
        Me.txPrompt.Name = "txPrompt"
        Me.txPrompt.Scrollbars = System.Windows.Forms.ScrollBars.Both
        Me.txPrompt.Size = New System.Drawing.Size(757, 120)
        Me.txPrompt.TabIndex = 59
        Me.txPrompt.WatermarkText = Nothing
        '
        'bExecute
        '
        Me.bExecute.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bExecute.BackColor = System.Drawing.Color.Yellow
        Me.bExecute.BorderColor = System.Drawing.Color.Empty
        Me.bExecute.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bExecute.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bExecute.Image = Global.cc.NorlaRix.My.Resources.Resources.Propose32is
        Me.bExecute.ImagePredefined = DCButtonX.PredefinedImages.Play
        Me.bExecute.ImageTextSpacing = 2
        Me.bExecute.IsBold = True
        Me.bExecute.IsBorder = False
        Me.bExecute.Location = New System.Drawing.Point(500, 0)
        Me.bExecute.Name = "bExecute"
        Me.bExecute.Size = New System.Drawing.Size(109, 38)
        Me.bExecute.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bExecute.StyleType = DCButtonX.StyleTypes.EmbossedWait
        Me.bExecute.TabIndex = 303
        Me.bExecute.Text = "Propose"
        Me.bExecute.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Center
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(158, Byte), Integer))
        '
        '
        '
        Me.lbInfo.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.lbInfo.BackgroundStyle.BorderLeftColor = System.Drawing.SystemColors.ButtonShadow
        Me.lbInfo.BackgroundStyle.BorderLeftWidth = 1
        Me.lbInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbInfo.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.lbInfo.Location = New System.Drawing.Point(610, 0)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.PaddingLeft = 6
        Me.lbInfo.Size = New System.Drawing.Size(647, 38)
        Me.lbInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.lbInfo.TabIndex = 304
        Me.lbInfo.Text = "Info"
        Me.lbInfo.WordWrap = True
        '
        'bClear
        '
        Me.bClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.bClear.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bClear.Image = Global.cc.NorlaRix.My.Resources.Resources.Delete24is
        Me.bClear.Location = New System.Drawing.Point(1143, 5)
        Me.bClear.Name = "bClear"
        Me.bClear.Size = New System.Drawing.Size(36, 29)
        Me.bClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bClear.TabIndex = 306
        '
        'bPastePaste
        '
        Me.bPastePaste.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bPastePaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bPastePaste.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.bPastePaste.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bPastePaste.Image = Global.cc.NorlaRix.My.Resources.Resources.clipboard_paste24i
        Me.bPastePaste.Location = New System.Drawing.Point(1217, 5)
        Me.bPastePaste.Name = "bPastePaste"
        Me.bPastePaste.Size = New System.Drawing.Size(36, 29)
        Me.bPastePaste.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bPastePaste.TabIndex = 305
        '
        'AiTemplatesControl
        '
        Me.AiTemplatesControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AiTemplatesControl.Location = New System.Drawing.Point(0, 40)
        Me.AiTemplatesControl.Name = "AiTemplatesControl"
        Me.AiTemplatesControl.Size = New System.Drawing.Size(500, 120)
        Me.AiTemplatesControl.TabIndex = 60
        '
        'bCopy
        '
        Me.bCopy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCopy.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.bCopy.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bCopy.Image = Global.cc.NorlaRix.My.Resources.Resources.copy24i
        Me.bCopy.Location = New System.Drawing.Point(1180, 5)
        Me.bCopy.Name = "bCopy"
        Me.bCopy.Size = New System.Drawing.Size(36, 29)
        Me.bCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bCopy.TabIndex = 310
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
        Me.panelTemplesTop.TabIndex = 311
        '
        'bSaveAs
        '
        Me.bSaveAs.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bSaveAs.BackColor = System.Drawing.Color.Transparent
        Me.bSaveAs.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bSaveAs.HoverImage = Global.cc.NorlaRix.My.Resources.Resources.folder_into16i
        Me.bSaveAs.Image = Global.cc.NorlaRix.My.Resources.Resources.folder_into16ih
        Me.bSaveAs.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bSaveAs.Location = New System.Drawing.Point(42, 5)
        Me.bSaveAs.Name = "bSaveAs"
        Me.bSaveAs.Size = New System.Drawing.Size(36, 29)
        Me.bSaveAs.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bSaveAs.TabIndex = 7
        '
        'bOpen
        '
        Me.bOpen.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bOpen.BackColor = System.Drawing.Color.Transparent
        Me.bOpen.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bOpen.HoverImage = Global.cc.NorlaRix.My.Resources.Resources.folder_out16i
        Me.bOpen.Image = Global.cc.NorlaRix.My.Resources.Resources.folder_out16ih
        Me.bOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bOpen.Location = New System.Drawing.Point(0, 5)
        Me.bOpen.Name = "bOpen"
        Me.bOpen.Size = New System.Drawing.Size(36, 29)
        Me.bOpen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bOpen.TabIndex = 6
        '
        'AIProposeEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panelTemplesTop)
        Me.Controls.Add(Me.bCopy)
        Me.Controls.Add(Me.bClear)
        Me.Controls.Add(Me.bPastePaste)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.bExecute)
        Me.Controls.Add(Me.AiTemplatesControl)
        Me.Controls.Add(Me.txPrompt)
        Me.Name = "AIProposeEditor"
        Me.Size = New System.Drawing.Size(1257, 160)
        Me.panelTemplesTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txPrompt As MultiLineControl
    Friend WithEvents AiTemplatesControl As AITemplatesControl
    Friend WithEvents bExecute As DCButtonX
    Friend WithEvents lbInfo As DevComponents.DotNetBar.LabelX
    Public WithEvents bClear As DevComponents.DotNetBar.ButtonX
    Public WithEvents bPastePaste As DevComponents.DotNetBar.ButtonX
    Public WithEvents bCopy As DevComponents.DotNetBar.ButtonX
    Friend WithEvents panelTemplesTop As System.Windows.Forms.Panel
    Public WithEvents bSaveAs As DevComponents.DotNetBar.ButtonX
    Public WithEvents bOpen As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
