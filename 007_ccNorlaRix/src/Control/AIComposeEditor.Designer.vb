Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AIComposeEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides Dispose to clean up the component list.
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
        Me.txPrompt = New MultiLineControl()
        Me.bExecute = New cc.NorlaRix.Control.DCButtonX()
        Me.lbInfo = New DevComponents.DotNetBar.LabelX()
        Me.bClear = New DevComponents.DotNetBar.ButtonX()
        Me.bPastePaste = New DevComponents.DotNetBar.ButtonX()
        Me.bCopy = New DevComponents.DotNetBar.ButtonX()
        Me.AiTemplatesControl = New cc.NorlaRix.Control.AITemplatesControl()
        Me.SuspendLayout()
        '
        'txPrompt
        '
        Me.txPrompt.AllowedChars = Nothing
        Me.txPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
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
        Me.txPrompt.Location = New System.Drawing.Point(500, 38)
        Me.txPrompt.MaxFieldWidth = 0
        Me.txPrompt.MaxTextLen = 32767
        Me.txPrompt.Name = "txPrompt"
        Me.txPrompt.Scrollbars = System.Windows.Forms.ScrollBars.Both
        Me.txPrompt.Size = New System.Drawing.Size(756, 719)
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
        Me.bExecute.Image = Global.cc.NorlaRix.My.Resources.Resources.Compose32is
        Me.bExecute.ImagePredefined = cc.NorlaRix.Control.DCButtonX.PredefinedImages.None
        Me.bExecute.ImageTextSpacing = 2
        Me.bExecute.IsBold = True
        Me.bExecute.IsBorder = False
        Me.bExecute.Location = New System.Drawing.Point(501, 0)
        Me.bExecute.Name = "bExecute"
        Me.bExecute.Size = New System.Drawing.Size(109, 38)
        Me.bExecute.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.bExecute.StyleType = cc.NorlaRix.Control.DCButtonX.StyleTypes.VB6SmallControls
        Me.bExecute.TabIndex = 304
        Me.bExecute.Text = "Propose"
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
        Me.lbInfo.PaddingRight = 120
        Me.lbInfo.Size = New System.Drawing.Size(646, 38)
        Me.lbInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.lbInfo.TabIndex = 0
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
        Me.bClear.Location = New System.Drawing.Point(1137, 5)
        Me.bClear.Name = "bClear"
        Me.bClear.Size = New System.Drawing.Size(36, 29)
        Me.bClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.bClear.TabIndex = 308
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
        Me.bPastePaste.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.bPastePaste.TabIndex = 307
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
        Me.bCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.bCopy.TabIndex = 309
        '
        'AiTemplatesControl
        '
        Me.AiTemplatesControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AiTemplatesControl.Location = New System.Drawing.Point(0, 0)
        Me.AiTemplatesControl.Name = "AiTemplatesControl"
        Me.AiTemplatesControl.Size = New System.Drawing.Size(500, 759)
        Me.AiTemplatesControl.TabIndex = 60
        '
        'AIComposeEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.bCopy)
        Me.Controls.Add(Me.bClear)
        Me.Controls.Add(Me.bPastePaste)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.bExecute)
        Me.Controls.Add(Me.AiTemplatesControl)
        Me.Controls.Add(Me.txPrompt)
        Me.Name = "AIComposeEditor"
        Me.Size = New System.Drawing.Size(1257, 760)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txPrompt As MultiLineControl
    Friend WithEvents AiTemplatesControl As AITemplatesControl
    Friend WithEvents bExecute As Control.DCButtonX
    Friend WithEvents lbInfo As DevComponents.DotNetBar.LabelX
    Public WithEvents bClear As DevComponents.DotNetBar.ButtonX
    Public WithEvents bPastePaste As DevComponents.DotNetBar.ButtonX
    Public WithEvents bCopy As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
