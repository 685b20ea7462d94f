Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AITranslateEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.txLangauge = New TextControl()
        Me.bExecute = New DCButtonX()
        Me.lbInfo = New DevComponents.DotNetBar.LabelX()
        Me.AiTemplateElementsEditor = New cc.NorlaRix.Control.AITemplateElementsEditor()
        Me.SuspendLayout()
        '
        'txLangauge
        '
        Me.txLangauge.AllowedChars = ""
        Me.txLangauge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txLangauge.IsBold = False
        Me.txLangauge.IsClearButton = False
        Me.txLangauge.IsFieldBold = False
        Me.txLangauge.IsFocusHighlightEnabled = False
        Me.txLangauge.IsLabelBorder = True
        Me.txLangauge.IsLabelOnTop = False
        Me.txLangauge.IsPinEnabled = False
        Me.txLangauge.IsReadOnly = False
        Me.txLangauge.IsUpper = False
        Me.txLangauge.LabelText = "Language"
        Me.txLangauge.LabelWidth = 110
        Me.txLangauge.Location = New System.Drawing.Point(500, 40)
        Me.txLangauge.MaxFieldWidth = Nothing
        Me.txLangauge.MaxTextLen = 32767
        Me.txLangauge.Name = "txLangauge"
        Me.txLangauge.Size = New System.Drawing.Size(344, 20)
        Me.txLangauge.TabIndex = 60
        '
        'bExecute
        '
        Me.bExecute.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bExecute.BackColor = System.Drawing.Color.Yellow
        Me.bExecute.BorderColor = System.Drawing.Color.Empty
        Me.bExecute.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.bExecute.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bExecute.Image = Global.cc.NorlaRix.My.Resources.Resources.Translate32is
        Me.bExecute.ImagePredefined = DCButtonX.PredefinedImages.None
        Me.bExecute.ImageTextSpacing = 2
        Me.bExecute.IsBold = True
        Me.bExecute.IsBorder = False
        Me.bExecute.Location = New System.Drawing.Point(500, 0)
        Me.bExecute.Name = "bExecute"
        Me.bExecute.Size = New System.Drawing.Size(109, 38)
        Me.bExecute.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.bExecute.StyleType = DCButtonX.StyleTypes.Command
        Me.bExecute.TabIndex = 302
        Me.bExecute.Text = "Translate"
        Me.bExecute.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(158, Byte), Integer))
        '
        '
        '
        Me.lbInfo.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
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
        Me.lbInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.lbInfo.TabIndex = 303
        Me.lbInfo.Text = "Info"
        Me.lbInfo.WordWrap = True
        '
        'AiTemplateElementsEditor
        '
        Me.AiTemplateElementsEditor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AiTemplateElementsEditor.AutoScroll = True
        '
        '
        '
        Me.AiTemplateElementsEditor.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderBottomWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderLeftWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderRightWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderTopWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.Class = "ItemPanel"
        Me.AiTemplateElementsEditor.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingBottom = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingLeft = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingRight = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingTop = 1
        Me.AiTemplateElementsEditor.ContainerControlProcessDialogKey = True
        Me.AiTemplateElementsEditor.DragDropSupport = True
        Me.AiTemplateElementsEditor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AiTemplateElementsEditor.ItemWidth = 120
        Me.AiTemplateElementsEditor.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AiTemplateElementsEditor.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AiTemplateElementsEditor.Location = New System.Drawing.Point(0, 0)
        Me.AiTemplateElementsEditor.Name = "AiTemplateElementsEditor"
        Me.AiTemplateElementsEditor.ReserveLeftSpace = False
        Me.AiTemplateElementsEditor.Size = New System.Drawing.Size(500, 120)
        Me.AiTemplateElementsEditor.TabIndex = 8
        Me.AiTemplateElementsEditor.Text = "AiTemplateElementsEditor1"
        '
        'AITranslateEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.bExecute)
        Me.Controls.Add(Me.txLangauge)
        Me.Controls.Add(Me.AiTemplateElementsEditor)
        Me.Name = "AITranslateEditor"
        Me.Size = New System.Drawing.Size(1257, 120)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AiTemplateElementsEditor As AITemplateElementsEditor
    Friend WithEvents txLangauge As TextControl
    Friend WithEvents bExecute As DCButtonX
    Friend WithEvents lbInfo As DevComponents.DotNetBar.LabelX

End Class
End Namespace
