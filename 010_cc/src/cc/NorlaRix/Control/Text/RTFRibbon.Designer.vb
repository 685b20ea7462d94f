Namespace cc.NorlaRix.Control.Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RTFRibbon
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RTFRibbon))
        Me.ribbonControl1 = New DevComponents.DotNetBar.RibbonControl
        Me.ribbonPanel1 = New DevComponents.DotNetBar.RibbonPanel
        Me.RibbonBar5 = New DevComponents.DotNetBar.RibbonBar
        Me.buttonPreview = New DevComponents.DotNetBar.ButtonItem
        Me.buttonPrint = New DevComponents.DotNetBar.ButtonItem
        Me.ribbonBar4 = New DevComponents.DotNetBar.RibbonBar
        Me.buttonFind = New DevComponents.DotNetBar.ButtonItem
        Me.itemContainer5 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonFindNext = New DevComponents.DotNetBar.ButtonItem
        Me.buttonReplace = New DevComponents.DotNetBar.ButtonItem
        Me.ribbonBar3 = New DevComponents.DotNetBar.RibbonBar
        Me.itemContainer6 = New DevComponents.DotNetBar.ItemContainer
        Me.itemContainer7 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonAlignLeft = New DevComponents.DotNetBar.ButtonItem
        Me.buttonAlignCenter = New DevComponents.DotNetBar.ButtonItem
        Me.buttonAlignRight = New DevComponents.DotNetBar.ButtonItem
        Me.buttonAlignJustify = New DevComponents.DotNetBar.ButtonItem
        Me.itemContainer8 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonBulletsNum = New DevComponents.DotNetBar.ButtonItem
        Me.buttonBullets = New DevComponents.DotNetBar.ButtonItem
        Me.buttonBulletsIndIn = New DevComponents.DotNetBar.ButtonItem
        Me.buttonBulletsIndOut = New DevComponents.DotNetBar.ButtonItem
        Me.itemContainer4 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonItem6 = New DevComponents.DotNetBar.ButtonItem
        Me.buttonItem7 = New DevComponents.DotNetBar.ButtonItem
        Me.ribbonBar2 = New DevComponents.DotNetBar.RibbonBar
        Me.itemContainer2 = New DevComponents.DotNetBar.ItemContainer
        Me.comboFont = New DevComponents.DotNetBar.ComboBoxItem
        Me.comboFontSize = New DevComponents.DotNetBar.ComboBoxItem
        Me.ComboItem1 = New DevComponents.Editors.ComboItem
        Me.ComboItem2 = New DevComponents.Editors.ComboItem
        Me.ComboItem3 = New DevComponents.Editors.ComboItem
        Me.ComboItem4 = New DevComponents.Editors.ComboItem
        Me.ComboItem5 = New DevComponents.Editors.ComboItem
        Me.ComboItem6 = New DevComponents.Editors.ComboItem
        Me.ComboItem7 = New DevComponents.Editors.ComboItem
        Me.ComboItem8 = New DevComponents.Editors.ComboItem
        Me.ComboItem9 = New DevComponents.Editors.ComboItem
        Me.ComboItem10 = New DevComponents.Editors.ComboItem
        Me.ComboItem11 = New DevComponents.Editors.ComboItem
        Me.ComboItem12 = New DevComponents.Editors.ComboItem
        Me.ComboItem13 = New DevComponents.Editors.ComboItem
        Me.ComboItem14 = New DevComponents.Editors.ComboItem
        Me.ComboItem15 = New DevComponents.Editors.ComboItem
        Me.ComboItem16 = New DevComponents.Editors.ComboItem
        Me.ComboItem17 = New DevComponents.Editors.ComboItem
        Me.ComboItem18 = New DevComponents.Editors.ComboItem
        Me.ComboItem19 = New DevComponents.Editors.ComboItem
        Me.itemContainer3 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonFontBold = New DevComponents.DotNetBar.ButtonItem
        Me.buttonFontItalic = New DevComponents.DotNetBar.ButtonItem
        Me.buttonFontUnderline = New DevComponents.DotNetBar.ButtonItem
        Me.buttonFontStrike = New DevComponents.DotNetBar.ButtonItem
        Me.buttonBackColor = New cc.NorlaRix.Control.ColorPickerDropDown
        Me.buttonTextColor = New cc.NorlaRix.Control.ColorPickerDropDown
        Me.buttonUndo1 = New DevComponents.DotNetBar.ButtonItem
        Me.buttonRedo1 = New DevComponents.DotNetBar.ButtonItem
        Me.ribbonBar1 = New DevComponents.DotNetBar.RibbonBar
        Me.buttonPaste = New DevComponents.DotNetBar.ButtonItem
        Me.itemContainer1 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonCut = New DevComponents.DotNetBar.ButtonItem
        Me.buttonCopy = New DevComponents.DotNetBar.ButtonItem
        Me.RibbonBar0 = New DevComponents.DotNetBar.RibbonBar
        Me.ItemContainer10 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonNew = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer11 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonOpen = New DevComponents.DotNetBar.ButtonItem
        Me.buttonSave = New DevComponents.DotNetBar.ButtonItem
        Me.buttonSaveAs = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer9 = New DevComponents.DotNetBar.ItemContainer
        Me.buttonUndo = New DevComponents.DotNetBar.ButtonItem
        Me.buttonRedo = New DevComponents.DotNetBar.ButtonItem
        Me.rtfTabItem = New DevComponents.DotNetBar.RibbonTabItem
        Me.RibbonTabItemGroup1 = New DevComponents.DotNetBar.RibbonTabItemGroup
        Me.buttonPageSetup = New DevComponents.DotNetBar.ButtonItem
        Me.ribbonControl1.SuspendLayout()
        Me.ribbonPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ribbonControl1
        '
        Me.ribbonControl1.AntiAlias = False
        Me.ribbonControl1.BackColor = System.Drawing.SystemColors.Control
        Me.ribbonControl1.CaptionVisible = True
        Me.ribbonControl1.Controls.Add(Me.ribbonPanel1)
        Me.ribbonControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ribbonControl1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.rtfTabItem})
        Me.ribbonControl1.Location = New System.Drawing.Point(0, 0)
        Me.ribbonControl1.MdiSystemItemVisible = False
        Me.ribbonControl1.Name = "ribbonControl1"
        Me.ribbonControl1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.ribbonControl1.Size = New System.Drawing.Size(829, 138)
        Me.ribbonControl1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ribbonControl1.TabGroupHeight = 14
        Me.ribbonControl1.TabGroups.AddRange(New DevComponents.DotNetBar.RibbonTabItemGroup() {Me.RibbonTabItemGroup1})
        Me.ribbonControl1.TabGroupsVisible = True
        Me.ribbonControl1.TabIndex = 13
        '
        'ribbonPanel1
        '
        Me.ribbonPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ribbonPanel1.Controls.Add(Me.RibbonBar5)
        Me.ribbonPanel1.Controls.Add(Me.ribbonBar4)
        Me.ribbonPanel1.Controls.Add(Me.ribbonBar3)
        Me.ribbonPanel1.Controls.Add(Me.ribbonBar2)
        Me.ribbonPanel1.Controls.Add(Me.ribbonBar1)
        Me.ribbonPanel1.Controls.Add(Me.RibbonBar0)
        Me.ribbonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ribbonPanel1.Location = New System.Drawing.Point(0, 56)
        Me.ribbonPanel1.Name = "ribbonPanel1"
        Me.ribbonPanel1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ribbonPanel1.Size = New System.Drawing.Size(829, 80)
        Me.ribbonPanel1.TabIndex = 1
        '
        'RibbonBar5
        '
        Me.RibbonBar5.AntiAlias = False
        Me.RibbonBar5.AutoOverflowEnabled = True
        Me.RibbonBar5.DialogLauncherVisible = True
        Me.RibbonBar5.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBar5.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonPreview, Me.buttonPrint})
        Me.RibbonBar5.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar5.Location = New System.Drawing.Point(705, 0)
        Me.RibbonBar5.Name = "RibbonBar5"
        Me.RibbonBar5.Size = New System.Drawing.Size(116, 77)
        Me.RibbonBar5.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar5.TabIndex = 6
        Me.RibbonBar5.Text = "Print"
        Me.RibbonBar5.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'buttonPreview
        '
        Me.buttonPreview.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonPreview.Image = CType(resources.GetObject("buttonPreview.Image"), System.Drawing.Image)
        Me.buttonPreview.ImagePaddingHorizontal = 8
        Me.buttonPreview.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonPreview.Name = "buttonPreview"
        Me.buttonPreview.Text = "Preview"
        '
        'buttonPrint
        '
        Me.buttonPrint.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonPrint.Image = CType(resources.GetObject("buttonPrint.Image"), System.Drawing.Image)
        Me.buttonPrint.ImagePaddingHorizontal = 8
        Me.buttonPrint.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonPrint.Name = "buttonPrint"
        Me.buttonPrint.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonPageSetup})
        '
        'ribbonBar4
        '
        Me.ribbonBar4.AntiAlias = False
        Me.ribbonBar4.AutoOverflowEnabled = True
        Me.ribbonBar4.DialogLauncherVisible = True
        Me.ribbonBar4.Dock = System.Windows.Forms.DockStyle.Left
        Me.ribbonBar4.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonFind, Me.itemContainer5})
        Me.ribbonBar4.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonBar4.Location = New System.Drawing.Point(589, 0)
        Me.ribbonBar4.Name = "ribbonBar4"
        Me.ribbonBar4.Size = New System.Drawing.Size(116, 77)
        Me.ribbonBar4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ribbonBar4.TabIndex = 4
        Me.ribbonBar4.Text = "Edit"
        Me.ribbonBar4.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'buttonFind
        '
        Me.buttonFind.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonFind.Enabled = False
        Me.buttonFind.Image = CType(resources.GetObject("buttonFind.Image"), System.Drawing.Image)
        Me.buttonFind.ImagePaddingHorizontal = 8
        Me.buttonFind.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonFind.Name = "buttonFind"
        Me.buttonFind.Text = "Find"
        '
        'itemContainer5
        '
        Me.itemContainer5.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.itemContainer5.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer5.Name = "itemContainer5"
        Me.itemContainer5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonFindNext, Me.buttonReplace})
        '
        'buttonFindNext
        '
        Me.buttonFindNext.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonFindNext.Enabled = False
        Me.buttonFindNext.Image = CType(resources.GetObject("buttonFindNext.Image"), System.Drawing.Image)
        Me.buttonFindNext.ImagePaddingHorizontal = 8
        Me.buttonFindNext.ImagePaddingVertical = 12
        Me.buttonFindNext.Name = "buttonFindNext"
        Me.buttonFindNext.Text = "Find next"
        Me.buttonFindNext.Visible = False
        '
        'buttonReplace
        '
        Me.buttonReplace.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonReplace.Enabled = False
        Me.buttonReplace.Image = CType(resources.GetObject("buttonReplace.Image"), System.Drawing.Image)
        Me.buttonReplace.ImagePaddingHorizontal = 8
        Me.buttonReplace.Name = "buttonReplace"
        Me.buttonReplace.Text = "Replace"
        Me.buttonReplace.Visible = False
        '
        'ribbonBar3
        '
        Me.ribbonBar3.AntiAlias = False
        Me.ribbonBar3.AutoOverflowEnabled = True
        Me.ribbonBar3.DialogLauncherVisible = True
        Me.ribbonBar3.Dock = System.Windows.Forms.DockStyle.Left
        Me.ribbonBar3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.itemContainer6, Me.itemContainer4})
        Me.ribbonBar3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonBar3.Location = New System.Drawing.Point(423, 0)
        Me.ribbonBar3.Name = "ribbonBar3"
        Me.ribbonBar3.Size = New System.Drawing.Size(166, 77)
        Me.ribbonBar3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ribbonBar3.TabIndex = 2
        Me.ribbonBar3.Text = "Paragraph"
        Me.ribbonBar3.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'itemContainer6
        '
        Me.itemContainer6.ItemSpacing = 3
        Me.itemContainer6.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.itemContainer6.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer6.Name = "itemContainer6"
        Me.itemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.itemContainer7, Me.itemContainer8})
        Me.itemContainer6.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'itemContainer7
        '
        Me.itemContainer7.BeginGroup = True
        Me.itemContainer7.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer7.Name = "itemContainer7"
        Me.itemContainer7.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonAlignLeft, Me.buttonAlignCenter, Me.buttonAlignRight, Me.buttonAlignJustify})
        '
        'buttonAlignLeft
        '
        Me.buttonAlignLeft.Enabled = False
        Me.buttonAlignLeft.Image = CType(resources.GetObject("buttonAlignLeft.Image"), System.Drawing.Image)
        Me.buttonAlignLeft.ImagePaddingHorizontal = 8
        Me.buttonAlignLeft.Name = "buttonAlignLeft"
        Me.buttonAlignLeft.Text = "Align Left"
        '
        'buttonAlignCenter
        '
        Me.buttonAlignCenter.Enabled = False
        Me.buttonAlignCenter.Image = CType(resources.GetObject("buttonAlignCenter.Image"), System.Drawing.Image)
        Me.buttonAlignCenter.ImagePaddingHorizontal = 8
        Me.buttonAlignCenter.Name = "buttonAlignCenter"
        Me.buttonAlignCenter.Text = "Align Center"
        '
        'buttonAlignRight
        '
        Me.buttonAlignRight.Enabled = False
        Me.buttonAlignRight.Image = CType(resources.GetObject("buttonAlignRight.Image"), System.Drawing.Image)
        Me.buttonAlignRight.ImagePaddingHorizontal = 8
        Me.buttonAlignRight.Name = "buttonAlignRight"
        Me.buttonAlignRight.Text = "Align Right"
        '
        'buttonAlignJustify
        '
        Me.buttonAlignJustify.Enabled = False
        Me.buttonAlignJustify.Image = CType(resources.GetObject("buttonAlignJustify.Image"), System.Drawing.Image)
        Me.buttonAlignJustify.ImagePaddingHorizontal = 8
        Me.buttonAlignJustify.Name = "buttonAlignJustify"
        Me.buttonAlignJustify.Text = "Justify"
        Me.buttonAlignJustify.Visible = False
        '
        'itemContainer8
        '
        Me.itemContainer8.BeginGroup = True
        Me.itemContainer8.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer8.Name = "itemContainer8"
        Me.itemContainer8.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonBulletsNum, Me.buttonBullets, Me.buttonBulletsIndIn, Me.buttonBulletsIndOut})
        '
        'buttonBulletsNum
        '
        Me.buttonBulletsNum.Image = CType(resources.GetObject("buttonBulletsNum.Image"), System.Drawing.Image)
        Me.buttonBulletsNum.ImagePaddingHorizontal = 8
        Me.buttonBulletsNum.Name = "buttonBulletsNum"
        Me.buttonBulletsNum.Text = "bullets numeric"
        Me.buttonBulletsNum.Visible = False
        '
        'buttonBullets
        '
        Me.buttonBullets.Image = CType(resources.GetObject("buttonBullets.Image"), System.Drawing.Image)
        Me.buttonBullets.ImagePaddingHorizontal = 8
        Me.buttonBullets.Name = "buttonBullets"
        Me.buttonBullets.Text = "bullets"
        '
        'buttonBulletsIndIn
        '
        Me.buttonBulletsIndIn.Image = CType(resources.GetObject("buttonBulletsIndIn.Image"), System.Drawing.Image)
        Me.buttonBulletsIndIn.ImagePaddingHorizontal = 8
        Me.buttonBulletsIndIn.Name = "buttonBulletsIndIn"
        Me.buttonBulletsIndIn.Text = "indent in"
        '
        'buttonBulletsIndOut
        '
        Me.buttonBulletsIndOut.Image = CType(resources.GetObject("buttonBulletsIndOut.Image"), System.Drawing.Image)
        Me.buttonBulletsIndOut.ImagePaddingHorizontal = 8
        Me.buttonBulletsIndOut.Name = "buttonBulletsIndOut"
        Me.buttonBulletsIndOut.Text = "indent out"
        '
        'itemContainer4
        '
        Me.itemContainer4.ItemSpacing = 3
        Me.itemContainer4.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.itemContainer4.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer4.Name = "itemContainer4"
        Me.itemContainer4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonItem6, Me.buttonItem7})
        Me.itemContainer4.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'buttonItem6
        '
        Me.buttonItem6.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonItem6.Enabled = False
        Me.buttonItem6.Image = CType(resources.GetObject("buttonItem6.Image"), System.Drawing.Image)
        Me.buttonItem6.ImagePaddingHorizontal = 8
        Me.buttonItem6.Name = "buttonItem6"
        Me.buttonItem6.Text = "Borders"
        Me.buttonItem6.Visible = False
        '
        'buttonItem7
        '
        Me.buttonItem7.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonItem7.Enabled = False
        Me.buttonItem7.Image = CType(resources.GetObject("buttonItem7.Image"), System.Drawing.Image)
        Me.buttonItem7.ImagePaddingHorizontal = 8
        Me.buttonItem7.Name = "buttonItem7"
        Me.buttonItem7.Text = "Shading"
        Me.buttonItem7.Visible = False
        '
        'ribbonBar2
        '
        Me.ribbonBar2.AntiAlias = False
        Me.ribbonBar2.AutoOverflowEnabled = True
        Me.ribbonBar2.DialogLauncherVisible = True
        Me.ribbonBar2.Dock = System.Windows.Forms.DockStyle.Left
        Me.ribbonBar2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.itemContainer2, Me.itemContainer3})
        Me.ribbonBar2.ItemSpacing = 5
        Me.ribbonBar2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ribbonBar2.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonBar2.Location = New System.Drawing.Point(192, 0)
        Me.ribbonBar2.Name = "ribbonBar2"
        Me.ribbonBar2.ResizeItemsToFit = False
        Me.ribbonBar2.Size = New System.Drawing.Size(231, 77)
        Me.ribbonBar2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ribbonBar2.TabIndex = 1
        Me.ribbonBar2.Text = "Font"
        Me.ribbonBar2.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'itemContainer2
        '
        Me.itemContainer2.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer2.Name = "itemContainer2"
        Me.itemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.comboFont, Me.comboFontSize})
        '
        'comboFont
        '
        Me.comboFont.ComboWidth = 168
        Me.comboFont.DropDownHeight = 600
        Me.comboFont.DropDownWidth = 242
        Me.comboFont.Enabled = False
        Me.comboFont.FontCombo = True
        Me.comboFont.ItemHeight = 12
        Me.comboFont.Name = "comboFont"
        '
        'comboFontSize
        '
        Me.comboFontSize.ComboWidth = 44
        Me.comboFontSize.DropDownHeight = 106
        Me.comboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.comboFontSize.Enabled = False
        Me.comboFontSize.ItemHeight = 12
        Me.comboFontSize.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5, Me.ComboItem6, Me.ComboItem7, Me.ComboItem8, Me.ComboItem9, Me.ComboItem10, Me.ComboItem11, Me.ComboItem12, Me.ComboItem13, Me.ComboItem14, Me.ComboItem15, Me.ComboItem16, Me.ComboItem17, Me.ComboItem18, Me.ComboItem19})
        Me.comboFontSize.Name = "comboFontSize"
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "6"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "7"
        '
        'ComboItem3
        '
        Me.ComboItem3.Text = "8"
        '
        'ComboItem4
        '
        Me.ComboItem4.Text = "9"
        '
        'ComboItem5
        '
        Me.ComboItem5.Text = "10"
        '
        'ComboItem6
        '
        Me.ComboItem6.Text = "11"
        '
        'ComboItem7
        '
        Me.ComboItem7.Text = "12"
        '
        'ComboItem8
        '
        Me.ComboItem8.Text = "14"
        '
        'ComboItem9
        '
        Me.ComboItem9.Text = "16"
        '
        'ComboItem10
        '
        Me.ComboItem10.Text = "18"
        '
        'ComboItem11
        '
        Me.ComboItem11.Text = "20"
        '
        'ComboItem12
        '
        Me.ComboItem12.Text = "22"
        '
        'ComboItem13
        '
        Me.ComboItem13.Text = "24"
        '
        'ComboItem14
        '
        Me.ComboItem14.Text = "26"
        '
        'ComboItem15
        '
        Me.ComboItem15.Text = "28"
        '
        'ComboItem16
        '
        Me.ComboItem16.Text = "32"
        '
        'ComboItem17
        '
        Me.ComboItem17.Text = "36"
        '
        'ComboItem18
        '
        Me.ComboItem18.Text = "48"
        '
        'ComboItem19
        '
        Me.ComboItem19.Text = "72"
        '
        'itemContainer3
        '
        Me.itemContainer3.BeginGroup = True
        Me.itemContainer3.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer3.Name = "itemContainer3"
        Me.itemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonFontBold, Me.buttonFontItalic, Me.buttonFontUnderline, Me.buttonFontStrike, Me.buttonBackColor, Me.buttonTextColor, Me.buttonUndo1, Me.buttonRedo1})
        '
        'buttonFontBold
        '
        Me.buttonFontBold.Enabled = False
        Me.buttonFontBold.Image = CType(resources.GetObject("buttonFontBold.Image"), System.Drawing.Image)
        Me.buttonFontBold.ImagePaddingHorizontal = 8
        Me.buttonFontBold.Name = "buttonFontBold"
        Me.buttonFontBold.Text = "Bold"
        '
        'buttonFontItalic
        '
        Me.buttonFontItalic.Enabled = False
        Me.buttonFontItalic.Image = CType(resources.GetObject("buttonFontItalic.Image"), System.Drawing.Image)
        Me.buttonFontItalic.ImagePaddingHorizontal = 8
        Me.buttonFontItalic.Name = "buttonFontItalic"
        Me.buttonFontItalic.Text = "Italic"
        '
        'buttonFontUnderline
        '
        Me.buttonFontUnderline.Enabled = False
        Me.buttonFontUnderline.Image = CType(resources.GetObject("buttonFontUnderline.Image"), System.Drawing.Image)
        Me.buttonFontUnderline.ImagePaddingHorizontal = 8
        Me.buttonFontUnderline.Name = "buttonFontUnderline"
        Me.buttonFontUnderline.Text = "Underline"
        '
        'buttonFontStrike
        '
        Me.buttonFontStrike.Enabled = False
        Me.buttonFontStrike.Image = CType(resources.GetObject("buttonFontStrike.Image"), System.Drawing.Image)
        Me.buttonFontStrike.ImagePaddingHorizontal = 8
        Me.buttonFontStrike.Name = "buttonFontStrike"
        Me.buttonFontStrike.Text = "Strike"
        '
        'buttonBackColor
        '
        Me.buttonBackColor.DisplayMoreColors = False
        Me.buttonBackColor.Image = CType(resources.GetObject("buttonBackColor.Image"), System.Drawing.Image)
        Me.buttonBackColor.ImagePaddingHorizontal = 8
        Me.buttonBackColor.Name = "buttonBackColor"
        Me.buttonBackColor.SelectedColorImageRectangle = New System.Drawing.Rectangle(0, 13, 16, 3)
        Me.buttonBackColor.Text = "Back Color"
        '
        'buttonTextColor
        '
        Me.buttonTextColor.Image = CType(resources.GetObject("buttonTextColor.Image"), System.Drawing.Image)
        Me.buttonTextColor.ImagePaddingHorizontal = 8
        Me.buttonTextColor.Name = "buttonTextColor"
        Me.buttonTextColor.SelectedColorImageRectangle = New System.Drawing.Rectangle(0, 13, 16, 3)
        Me.buttonTextColor.Text = "Text Color"
        '
        'buttonUndo1
        '
        Me.buttonUndo1.Image = CType(resources.GetObject("buttonUndo1.Image"), System.Drawing.Image)
        Me.buttonUndo1.ImagePaddingHorizontal = 8
        Me.buttonUndo1.Name = "buttonUndo1"
        Me.buttonUndo1.Text = "Undo"
        Me.buttonUndo1.Visible = False
        '
        'buttonRedo1
        '
        Me.buttonRedo1.Image = CType(resources.GetObject("buttonRedo1.Image"), System.Drawing.Image)
        Me.buttonRedo1.ImagePaddingHorizontal = 8
        Me.buttonRedo1.Name = "buttonRedo1"
        Me.buttonRedo1.Text = "Redo"
        Me.buttonRedo1.Visible = False
        '
        'ribbonBar1
        '
        Me.ribbonBar1.AntiAlias = False
        Me.ribbonBar1.AutoOverflowEnabled = True
        Me.ribbonBar1.DialogLauncherVisible = True
        Me.ribbonBar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ribbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonPaste, Me.itemContainer1})
        Me.ribbonBar1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonBar1.Location = New System.Drawing.Point(120, 0)
        Me.ribbonBar1.Name = "ribbonBar1"
        Me.ribbonBar1.Size = New System.Drawing.Size(72, 77)
        Me.ribbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ribbonBar1.TabIndex = 0
        Me.ribbonBar1.Text = "Clipboard"
        Me.ribbonBar1.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'buttonPaste
        '
        Me.buttonPaste.Enabled = False
        Me.buttonPaste.Image = CType(resources.GetObject("buttonPaste.Image"), System.Drawing.Image)
        Me.buttonPaste.ImagePaddingHorizontal = 8
        Me.buttonPaste.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonPaste.Name = "buttonPaste"
        Me.buttonPaste.Text = "Paste"
        '
        'itemContainer1
        '
        Me.itemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.itemContainer1.MinimumSize = New System.Drawing.Size(0, 0)
        Me.itemContainer1.Name = "itemContainer1"
        Me.itemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonCut, Me.buttonCopy})
        '
        'buttonCut
        '
        Me.buttonCut.Enabled = False
        Me.buttonCut.Image = CType(resources.GetObject("buttonCut.Image"), System.Drawing.Image)
        Me.buttonCut.ImagePaddingHorizontal = 8
        Me.buttonCut.Name = "buttonCut"
        Me.buttonCut.Text = "Cut"
        '
        'buttonCopy
        '
        Me.buttonCopy.Enabled = False
        Me.buttonCopy.Image = CType(resources.GetObject("buttonCopy.Image"), System.Drawing.Image)
        Me.buttonCopy.ImagePaddingHorizontal = 8
        Me.buttonCopy.Name = "buttonCopy"
        Me.buttonCopy.Text = "Copy"
        '
        'RibbonBar0
        '
        Me.RibbonBar0.AntiAlias = False
        Me.RibbonBar0.AutoOverflowEnabled = True
        Me.RibbonBar0.DialogLauncherVisible = True
        Me.RibbonBar0.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBar0.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer10, Me.ItemContainer9})
        Me.RibbonBar0.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar0.Location = New System.Drawing.Point(3, 0)
        Me.RibbonBar0.Name = "RibbonBar0"
        Me.RibbonBar0.Size = New System.Drawing.Size(117, 77)
        Me.RibbonBar0.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar0.TabIndex = 5
        Me.RibbonBar0.Text = "Document"
        Me.RibbonBar0.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ItemContainer10
        '
        Me.ItemContainer10.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer10.MinimumSize = New System.Drawing.Size(0, 0)
        Me.ItemContainer10.Name = "ItemContainer10"
        Me.ItemContainer10.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonNew, Me.ItemContainer11})
        '
        'buttonNew
        '
        Me.buttonNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonNew.Image = CType(resources.GetObject("buttonNew.Image"), System.Drawing.Image)
        Me.buttonNew.ImagePaddingHorizontal = 8
        Me.buttonNew.ImagePaddingVertical = 12
        Me.buttonNew.Name = "buttonNew"
        Me.buttonNew.Text = "New"
        '
        'ItemContainer11
        '
        Me.ItemContainer11.BeginGroup = True
        Me.ItemContainer11.MinimumSize = New System.Drawing.Size(0, 0)
        Me.ItemContainer11.Name = "ItemContainer11"
        Me.ItemContainer11.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonOpen, Me.buttonSave})
        '
        'buttonOpen
        '
        Me.buttonOpen.Image = CType(resources.GetObject("buttonOpen.Image"), System.Drawing.Image)
        Me.buttonOpen.ImagePaddingHorizontal = 12
        Me.buttonOpen.ImagePaddingVertical = 9
        Me.buttonOpen.Name = "buttonOpen"
        Me.buttonOpen.Text = "Open"
        '
        'buttonSave
        '
        Me.buttonSave.BeginGroup = True
        Me.buttonSave.Image = CType(resources.GetObject("buttonSave.Image"), System.Drawing.Image)
        Me.buttonSave.ImagePaddingHorizontal = 12
        Me.buttonSave.ImagePaddingVertical = 9
        Me.buttonSave.Name = "buttonSave"
        Me.buttonSave.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonSaveAs})
        Me.buttonSave.Text = "Save"
        '
        'buttonSaveAs
        '
        Me.buttonSaveAs.Image = CType(resources.GetObject("buttonSaveAs.Image"), System.Drawing.Image)
        Me.buttonSaveAs.ImagePaddingHorizontal = 8
        Me.buttonSaveAs.Name = "buttonSaveAs"
        Me.buttonSaveAs.Text = "Save as"
        '
        'ItemContainer9
        '
        Me.ItemContainer9.BeginGroup = True
        Me.ItemContainer9.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer9.MinimumSize = New System.Drawing.Size(0, 0)
        Me.ItemContainer9.Name = "ItemContainer9"
        Me.ItemContainer9.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonUndo, Me.buttonRedo})
        '
        'buttonUndo
        '
        Me.buttonUndo.Enabled = False
        Me.buttonUndo.Image = CType(resources.GetObject("buttonUndo.Image"), System.Drawing.Image)
        Me.buttonUndo.ImagePaddingHorizontal = 12
        Me.buttonUndo.ImagePaddingVertical = 12
        Me.buttonUndo.Name = "buttonUndo"
        Me.buttonUndo.Text = "Undo"
        '
        'buttonRedo
        '
        Me.buttonRedo.BeginGroup = True
        Me.buttonRedo.Enabled = False
        Me.buttonRedo.Image = CType(resources.GetObject("buttonRedo.Image"), System.Drawing.Image)
        Me.buttonRedo.ImagePaddingHorizontal = 12
        Me.buttonRedo.ImagePaddingVertical = 9
        Me.buttonRedo.Name = "buttonRedo"
        Me.buttonRedo.Text = "Redo"
        '
        'rtfTabItem
        '
        Me.rtfTabItem.Checked = True
        Me.rtfTabItem.ImagePaddingHorizontal = 8
        Me.rtfTabItem.Name = "rtfTabItem"
        Me.rtfTabItem.Panel = Me.ribbonPanel1
        Me.rtfTabItem.Text = "Write"
        '
        'RibbonTabItemGroup1
        '
        Me.RibbonTabItemGroup1.Color = DevComponents.DotNetBar.eRibbonTabGroupColor.Orange
        Me.RibbonTabItemGroup1.GroupTitle = "Tab Group"
        Me.RibbonTabItemGroup1.Name = "RibbonTabItemGroup1"
        Me.RibbonTabItemGroup1.Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.RibbonTabItemGroup1.Style.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.RibbonTabItemGroup1.Style.BackColorGradientAngle = 90
        Me.RibbonTabItemGroup1.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup1.Style.BorderBottomWidth = 1
        Me.RibbonTabItemGroup1.Style.BorderColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(59, Byte), Integer))
        Me.RibbonTabItemGroup1.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup1.Style.BorderLeftWidth = 1
        Me.RibbonTabItemGroup1.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup1.Style.BorderRightWidth = 1
        Me.RibbonTabItemGroup1.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RibbonTabItemGroup1.Style.BorderTopWidth = 1
        Me.RibbonTabItemGroup1.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.RibbonTabItemGroup1.Style.TextColor = System.Drawing.Color.Black
        Me.RibbonTabItemGroup1.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        'buttonPageSetup
        '
        Me.buttonPageSetup.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonPageSetup.Image = CType(resources.GetObject("buttonPageSetup.Image"), System.Drawing.Image)
        Me.buttonPageSetup.ImagePaddingHorizontal = 8
        Me.buttonPageSetup.Name = "buttonPageSetup"
        Me.buttonPageSetup.Text = "Page Setup.."
        '
        'RTFRibbon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.ribbonControl1)
        Me.Name = "RTFRibbon"
        Me.Size = New System.Drawing.Size(829, 333)
        Me.ribbonControl1.ResumeLayout(False)
        Me.ribbonControl1.PerformLayout()
        Me.ribbonPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ribbonControl1 As DevComponents.DotNetBar.RibbonControl
    Friend WithEvents ribbonPanel1 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents ribbonBar4 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonFind As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents itemContainer5 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonReplace As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonFindNext As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonBar3 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents itemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents itemContainer7 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonAlignLeft As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonAlignCenter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonAlignRight As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonAlignJustify As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents itemContainer8 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonBulletsNum As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonBullets As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonBulletsIndOut As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonBulletsIndIn As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents itemContainer4 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonItem6 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonItem7 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonBar2 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents itemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents comboFont As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents comboFontSize As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
    Friend WithEvents itemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonFontBold As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonFontItalic As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonFontUnderline As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonFontStrike As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonTextColor As cc.NorlaRix.Control.ColorPickerDropDown
    Friend WithEvents buttonBackColor As cc.NorlaRix.Control.ColorPickerDropDown
    Friend WithEvents ribbonBar1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonPaste As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents itemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonCut As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rtfTabItem As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTabItemGroup1 As DevComponents.DotNetBar.RibbonTabItemGroup
    Friend WithEvents ComboItem8 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem9 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem10 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem11 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem12 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem13 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem14 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem15 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem16 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem17 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem18 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem19 As DevComponents.Editors.ComboItem
    Friend WithEvents buttonRedo1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonUndo1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBar0 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer9 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonUndo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonRedo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer10 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer11 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents buttonOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonSaveAs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBar5 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonPreview As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonPrint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonPageSetup As DevComponents.DotNetBar.ButtonItem

End Class
End Namespace
