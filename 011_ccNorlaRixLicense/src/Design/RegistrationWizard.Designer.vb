Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegistrationWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RegistrationWizard))
        Me.Wizard1 = New DevComponents.DotNetBar.Wizard
        Me.WizardPage1 = New DevComponents.DotNetBar.WizardPage
        Me.bOpen = New DevComponents.DotNetBar.ButtonX
        Me.lb1OpenText = New System.Windows.Forms.Label
        Me.lb1Welcome = New System.Windows.Forms.Label
        Me.lb1Body = New System.Windows.Forms.Label
        Me.lb1Next = New System.Windows.Forms.Label
        Me.WizardPage2 = New DevComponents.DotNetBar.WizardPage
        Me.lb2Next = New System.Windows.Forms.Label
        Me.tx2OtherCountry = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.chOtherCountry = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chIT = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chAT = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chDE = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.lb2Title = New System.Windows.Forms.Label
        Me.WizardPage3 = New DevComponents.DotNetBar.WizardPage
        Me.lb3Title2 = New System.Windows.Forms.Label
        Me.lbLanguage = New System.Windows.Forms.Label
        Me.cbLanguage = New System.Windows.Forms.ComboBox
        Me.tx3OtherFirmType = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.lb3Next = New System.Windows.Forms.Label
        Me.ch3OtherFirmType = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chPrivate = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chFirm = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.lb3Title = New System.Windows.Forms.Label
        Me.WizardPage4 = New DevComponents.DotNetBar.WizardPage
        Me.txCity = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.lb4Next = New System.Windows.Forms.Label
        Me.txZip = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.lb4Title = New System.Windows.Forms.Label
        Me.txAddress = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.txName2 = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.txName1 = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.WizardPage5 = New DevComponents.DotNetBar.WizardPage
        Me.chCompany = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.txTaxNumber = New DevComponents.DotNetBar.Controls.MaskedTextBoxAdv
        Me.txVATId = New DevComponents.DotNetBar.Controls.MaskedTextBoxAdv
        Me.lb5Title2 = New System.Windows.Forms.Label
        Me.lb5Next = New System.Windows.Forms.Label
        Me.lb5Title = New System.Windows.Forms.Label
        Me.txTelefon = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.txEmail = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.WizardPage6 = New DevComponents.DotNetBar.WizardPage
        Me.lb6Des3 = New System.Windows.Forms.Label
        Me.bMail = New DevComponents.DotNetBar.ButtonX
        Me.bSave = New DevComponents.DotNetBar.ButtonX
        Me.bUpload = New DevComponents.DotNetBar.ButtonX
        Me.lb6Title = New System.Windows.Forms.Label
        Me.lb6Des2 = New System.Windows.Forms.Label
        Me.lb6Des1 = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.WizardPage4.SuspendLayout()
        Me.WizardPage5.SuspendLayout()
        Me.WizardPage6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.BackColor = System.Drawing.SystemColors.Window
        Me.Wizard1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Wizard1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard1.FinishButtonTabIndex = 3
        Me.Wizard1.FooterStyle.BackColor = System.Drawing.SystemColors.Control
        Me.Wizard1.FooterStyle.BackColorGradientAngle = 90
        Me.Wizard1.FooterStyle.BorderBottomWidth = 1
        Me.Wizard1.FooterStyle.BorderColor = System.Drawing.SystemColors.Control
        Me.Wizard1.FooterStyle.BorderLeftWidth = 1
        Me.Wizard1.FooterStyle.BorderRightWidth = 1
        Me.Wizard1.FooterStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Etched
        Me.Wizard1.FooterStyle.BorderTopColor = System.Drawing.SystemColors.Control
        Me.Wizard1.FooterStyle.BorderTopWidth = 1
        Me.Wizard1.FooterStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.Wizard1.FooterStyle.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Wizard1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wizard1.HeaderCaptionFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.HeaderDescriptionIndent = 90
        Me.Wizard1.HeaderImage = CType(resources.GetObject("Wizard1.HeaderImage"), System.Drawing.Image)
        Me.Wizard1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.Wizard1.HeaderStyle.BackColor2 = System.Drawing.SystemColors.Window
        Me.Wizard1.HeaderStyle.BackColorGradientAngle = 90
        Me.Wizard1.HeaderStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.Wizard1.HeaderStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.Wizard1.HeaderStyle.BorderBottomWidth = 1
        Me.Wizard1.HeaderStyle.BorderColor = System.Drawing.SystemColors.Control
        Me.Wizard1.HeaderStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.Wizard1.HeaderStyle.BorderLeftColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.Wizard1.HeaderStyle.BorderLeftWidth = 1
        Me.Wizard1.HeaderStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.Wizard1.HeaderStyle.BorderRightWidth = 1
        Me.Wizard1.HeaderStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.Wizard1.HeaderStyle.BorderTopWidth = 1
        Me.Wizard1.HeaderStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.HeaderStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.Wizard1.HeaderStyle.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Wizard1.HelpButtonVisible = False
        Me.Wizard1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.Wizard1.Location = New System.Drawing.Point(0, 0)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Size = New System.Drawing.Size(545, 408)
        Me.Wizard1.TabIndex = 0
        Me.Wizard1.WizardPages.AddRange(New DevComponents.DotNetBar.WizardPage() {Me.WizardPage1, Me.WizardPage2, Me.WizardPage3, Me.WizardPage4, Me.WizardPage5, Me.WizardPage6})
        '
        'WizardPage1
        '
        Me.WizardPage1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage1.BackColor = System.Drawing.Color.White
        Me.WizardPage1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.WizardPage1.Controls.Add(Me.bOpen)
        Me.WizardPage1.Controls.Add(Me.lb1OpenText)
        Me.WizardPage1.Controls.Add(Me.lb1Welcome)
        Me.WizardPage1.Controls.Add(Me.lb1Body)
        Me.WizardPage1.Controls.Add(Me.lb1Next)
        Me.WizardPage1.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WizardPage1.InteriorPage = False
        Me.WizardPage1.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.Size = New System.Drawing.Size(545, 362)
        Me.WizardPage1.Style.BackColor = System.Drawing.Color.White
        Me.WizardPage1.Style.BackgroundImage = CType(resources.GetObject("WizardPage1.Style.BackgroundImage"), System.Drawing.Image)
        Me.WizardPage1.Style.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.TopLeft
        Me.WizardPage1.TabIndex = 7
        '
        'bOpen
        '
        Me.bOpen.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOpen.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.bOpen.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bOpen.ForeColor = System.Drawing.Color.Black
        Me.bOpen.Image = CType(resources.GetObject("bOpen.Image"), System.Drawing.Image)
        Me.bOpen.Location = New System.Drawing.Point(230, 246)
        Me.bOpen.Name = "bOpen"
        Me.bOpen.Size = New System.Drawing.Size(315, 31)
        Me.bOpen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bOpen.TabIndex = 24
        Me.bOpen.Text = "Open a Registration from disk"
        '
        'lb1OpenText
        '
        Me.lb1OpenText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb1OpenText.BackColor = System.Drawing.Color.Transparent
        Me.lb1OpenText.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb1OpenText.Location = New System.Drawing.Point(230, 171)
        Me.lb1OpenText.Name = "lb1OpenText"
        Me.lb1OpenText.Size = New System.Drawing.Size(312, 65)
        Me.lb1OpenText.TabIndex = 3
        Me.lb1OpenText.Text = "If you already have a registration file in firm, you may import it here"
        '
        'lb1Welcome
        '
        Me.lb1Welcome.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb1Welcome.BackColor = System.Drawing.Color.Transparent
        Me.lb1Welcome.Font = New System.Drawing.Font("Century Gothic", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb1Welcome.Location = New System.Drawing.Point(226, 18)
        Me.lb1Welcome.Name = "lb1Welcome"
        Me.lb1Welcome.Size = New System.Drawing.Size(305, 66)
        Me.lb1Welcome.TabIndex = 0
        Me.lb1Welcome.Text = "Welcome to the Registration Wizard"
        '
        'lb1Body
        '
        Me.lb1Body.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb1Body.BackColor = System.Drawing.Color.Transparent
        Me.lb1Body.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb1Body.Location = New System.Drawing.Point(230, 95)
        Me.lb1Body.Name = "lb1Body"
        Me.lb1Body.Size = New System.Drawing.Size(312, 81)
        Me.lb1Body.TabIndex = 1
        Me.lb1Body.Text = "This wizard will guide you step by step through the easy Registration Process"
        '
        'lb1Next
        '
        Me.lb1Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb1Next.BackColor = System.Drawing.Color.Transparent
        Me.lb1Next.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb1Next.Location = New System.Drawing.Point(226, 310)
        Me.lb1Next.Name = "lb1Next"
        Me.lb1Next.Size = New System.Drawing.Size(316, 52)
        Me.lb1Next.TabIndex = 2
        Me.lb1Next.Text = "To continue, click Next."
        '
        'WizardPage2
        '
        Me.WizardPage2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage2.AntiAlias = False
        Me.WizardPage2.BackColor = System.Drawing.SystemColors.Window
        Me.WizardPage2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.WizardPage2.Controls.Add(Me.lb2Next)
        Me.WizardPage2.Controls.Add(Me.tx2OtherCountry)
        Me.WizardPage2.Controls.Add(Me.chOtherCountry)
        Me.WizardPage2.Controls.Add(Me.chIT)
        Me.WizardPage2.Controls.Add(Me.chAT)
        Me.WizardPage2.Controls.Add(Me.chDE)
        Me.WizardPage2.Controls.Add(Me.lb2Title)
        Me.WizardPage2.Location = New System.Drawing.Point(7, 72)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.PageDescription = "Information about the acquisition"
        Me.WizardPage2.PageTitle = "Acquisition"
        Me.WizardPage2.Size = New System.Drawing.Size(531, 278)
        Me.WizardPage2.TabIndex = 8
        '
        'lb2Next
        '
        Me.lb2Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb2Next.BackColor = System.Drawing.Color.Transparent
        Me.lb2Next.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb2Next.Location = New System.Drawing.Point(80, 237)
        Me.lb2Next.Name = "lb2Next"
        Me.lb2Next.Size = New System.Drawing.Size(386, 29)
        Me.lb2Next.TabIndex = 6
        Me.lb2Next.Text = "To continue, click Next."
        '
        'tx2OtherCountry
        '
        Me.tx2OtherCountry.Border.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx2OtherCountry.Border.BorderBottomWidth = 1
        Me.tx2OtherCountry.Border.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.tx2OtherCountry.Border.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx2OtherCountry.Border.BorderLeftWidth = 1
        Me.tx2OtherCountry.Border.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx2OtherCountry.Border.BorderRightWidth = 1
        Me.tx2OtherCountry.Border.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx2OtherCountry.Border.BorderTopWidth = 1
        Me.tx2OtherCountry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tx2OtherCountry.Location = New System.Drawing.Point(189, 165)
        Me.tx2OtherCountry.Name = "tx2OtherCountry"
        Me.tx2OtherCountry.Size = New System.Drawing.Size(166, 16)
        Me.tx2OtherCountry.TabIndex = 5
        Me.tx2OtherCountry.Visible = False
        Me.tx2OtherCountry.WatermarkText = "Name of the country"
        '
        'chOtherCountry
        '
        Me.chOtherCountry.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chOtherCountry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chOtherCountry.Location = New System.Drawing.Point(85, 160)
        Me.chOtherCountry.Name = "chOtherCountry"
        Me.chOtherCountry.Size = New System.Drawing.Size(100, 23)
        Me.chOtherCountry.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.chOtherCountry.TabIndex = 4
        Me.chOtherCountry.Text = "Other country"
        '
        'chIT
        '
        Me.chIT.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chIT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chIT.Location = New System.Drawing.Point(85, 130)
        Me.chIT.Name = "chIT"
        Me.chIT.Size = New System.Drawing.Size(259, 23)
        Me.chIT.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.chIT.TabIndex = 3
        Me.chIT.Text = "Italy"
        '
        'chAT
        '
        Me.chAT.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chAT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chAT.Location = New System.Drawing.Point(85, 100)
        Me.chAT.Name = "chAT"
        Me.chAT.Size = New System.Drawing.Size(259, 23)
        Me.chAT.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.chAT.TabIndex = 2
        Me.chAT.Text = "Austria"
        '
        'chDE
        '
        Me.chDE.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chDE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chDE.Location = New System.Drawing.Point(85, 72)
        Me.chDE.Name = "chDE"
        Me.chDE.Size = New System.Drawing.Size(100, 23)
        Me.chDE.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.chDE.TabIndex = 1
        Me.chDE.Text = "Germany"
        '
        'lb2Title
        '
        Me.lb2Title.AutoSize = True
        Me.lb2Title.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb2Title.Location = New System.Drawing.Point(80, 20)
        Me.lb2Title.Name = "lb2Title"
        Me.lb2Title.Size = New System.Drawing.Size(203, 20)
        Me.lb2Title.TabIndex = 0
        Me.lb2Title.Text = "Please select your Country"
        '
        'WizardPage3
        '
        Me.WizardPage3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage3.AntiAlias = False
        Me.WizardPage3.BackColor = System.Drawing.SystemColors.Window
        Me.WizardPage3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.WizardPage3.Controls.Add(Me.lb3Title2)
        Me.WizardPage3.Controls.Add(Me.lbLanguage)
        Me.WizardPage3.Controls.Add(Me.cbLanguage)
        Me.WizardPage3.Controls.Add(Me.tx3OtherFirmType)
        Me.WizardPage3.Controls.Add(Me.lb3Next)
        Me.WizardPage3.Controls.Add(Me.ch3OtherFirmType)
        Me.WizardPage3.Controls.Add(Me.chPrivate)
        Me.WizardPage3.Controls.Add(Me.chFirm)
        Me.WizardPage3.Controls.Add(Me.lb3Title)
        Me.WizardPage3.Location = New System.Drawing.Point(7, 72)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.PageDescription = "< Wizard step description >"
        Me.WizardPage3.PageTitle = "< Wizard step title >"
        Me.WizardPage3.Size = New System.Drawing.Size(531, 278)
        Me.WizardPage3.TabIndex = 9
        '
        'lb3Title2
        '
        Me.lb3Title2.AutoSize = True
        Me.lb3Title2.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb3Title2.Location = New System.Drawing.Point(80, 100)
        Me.lb3Title2.Name = "lb3Title2"
        Me.lb3Title2.Size = New System.Drawing.Size(220, 20)
        Me.lb3Title2.TabIndex = 24
        Me.lb3Title2.Text = "Please select the kind of user"
        '
        'lbLanguage
        '
        Me.lbLanguage.AutoSize = True
        Me.lbLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbLanguage.Location = New System.Drawing.Point(88, 60)
        Me.lbLanguage.Name = "lbLanguage"
        Me.lbLanguage.Size = New System.Drawing.Size(71, 15)
        Me.lbLanguage.TabIndex = 23
        Me.lbLanguage.Text = "Language"
        '
        'cbLanguage
        '
        Me.cbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbLanguage.FormattingEnabled = True
        Me.cbLanguage.Items.AddRange(New Object() {"Deutsch", "Italiano", "English"})
        Me.cbLanguage.Location = New System.Drawing.Point(166, 56)
        Me.cbLanguage.Name = "cbLanguage"
        Me.cbLanguage.Size = New System.Drawing.Size(166, 23)
        Me.cbLanguage.TabIndex = 22
        '
        'tx3OtherFirmType
        '
        Me.tx3OtherFirmType.Border.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx3OtherFirmType.Border.BorderBottomWidth = 1
        Me.tx3OtherFirmType.Border.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.tx3OtherFirmType.Border.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx3OtherFirmType.Border.BorderLeftWidth = 1
        Me.tx3OtherFirmType.Border.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx3OtherFirmType.Border.BorderRightWidth = 1
        Me.tx3OtherFirmType.Border.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.tx3OtherFirmType.Border.BorderTopWidth = 1
        Me.tx3OtherFirmType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tx3OtherFirmType.Location = New System.Drawing.Point(166, 197)
        Me.tx3OtherFirmType.Name = "tx3OtherFirmType"
        Me.tx3OtherFirmType.Size = New System.Drawing.Size(166, 16)
        Me.tx3OtherFirmType.TabIndex = 14
        Me.tx3OtherFirmType.Visible = False
        Me.tx3OtherFirmType.WatermarkText = "Type of customer"
        '
        'lb3Next
        '
        Me.lb3Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb3Next.BackColor = System.Drawing.Color.Transparent
        Me.lb3Next.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb3Next.Location = New System.Drawing.Point(80, 237)
        Me.lb3Next.Name = "lb3Next"
        Me.lb3Next.Size = New System.Drawing.Size(389, 29)
        Me.lb3Next.TabIndex = 13
        Me.lb3Next.Text = "To continue, click Next."
        '
        'ch3OtherFirmType
        '
        Me.ch3OtherFirmType.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.ch3OtherFirmType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ch3OtherFirmType.Location = New System.Drawing.Point(85, 192)
        Me.ch3OtherFirmType.Name = "ch3OtherFirmType"
        Me.ch3OtherFirmType.Size = New System.Drawing.Size(75, 23)
        Me.ch3OtherFirmType.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.ch3OtherFirmType.TabIndex = 11
        Me.ch3OtherFirmType.Text = "Other"
        '
        'chPrivate
        '
        Me.chPrivate.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chPrivate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chPrivate.Location = New System.Drawing.Point(85, 163)
        Me.chPrivate.Name = "chPrivate"
        Me.chPrivate.Size = New System.Drawing.Size(259, 23)
        Me.chPrivate.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.chPrivate.TabIndex = 9
        Me.chPrivate.Text = "Private"
        '
        'chFirm
        '
        Me.chFirm.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chFirm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chFirm.Location = New System.Drawing.Point(85, 134)
        Me.chFirm.Name = "chFirm"
        Me.chFirm.Size = New System.Drawing.Size(260, 23)
        Me.chFirm.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.chFirm.TabIndex = 8
        Me.chFirm.Text = "Firm"
        '
        'lb3Title
        '
        Me.lb3Title.AutoSize = True
        Me.lb3Title.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb3Title.Location = New System.Drawing.Point(80, 20)
        Me.lb3Title.Name = "lb3Title"
        Me.lb3Title.Size = New System.Drawing.Size(216, 20)
        Me.lb3Title.TabIndex = 7
        Me.lb3Title.Text = "Please select your language"
        '
        'WizardPage4
        '
        Me.WizardPage4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage4.AntiAlias = False
        Me.WizardPage4.BackColor = System.Drawing.SystemColors.Window
        Me.WizardPage4.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.WizardPage4.Controls.Add(Me.txCity)
        Me.WizardPage4.Controls.Add(Me.lb4Next)
        Me.WizardPage4.Controls.Add(Me.txZip)
        Me.WizardPage4.Controls.Add(Me.lb4Title)
        Me.WizardPage4.Controls.Add(Me.txAddress)
        Me.WizardPage4.Controls.Add(Me.txName2)
        Me.WizardPage4.Controls.Add(Me.txName1)
        Me.WizardPage4.Location = New System.Drawing.Point(7, 72)
        Me.WizardPage4.Name = "WizardPage4"
        Me.WizardPage4.PageDescription = "< Wizard step description >"
        Me.WizardPage4.PageTitle = "< Wizard step title >"
        Me.WizardPage4.Size = New System.Drawing.Size(531, 278)
        Me.WizardPage4.TabIndex = 10
        '
        'txCity
        '
        Me.txCity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txCity.Border.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txCity.Border.Class = "TextBoxBorder"
        Me.txCity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCity.Location = New System.Drawing.Point(153, 178)
        Me.txCity.Name = "txCity"
        Me.txCity.Size = New System.Drawing.Size(227, 21)
        Me.txCity.TabIndex = 8
        Me.txCity.WatermarkText = "Location"
        '
        'lb4Next
        '
        Me.lb4Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb4Next.BackColor = System.Drawing.Color.Transparent
        Me.lb4Next.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb4Next.Location = New System.Drawing.Point(80, 237)
        Me.lb4Next.Name = "lb4Next"
        Me.lb4Next.Size = New System.Drawing.Size(388, 29)
        Me.lb4Next.TabIndex = 15
        Me.lb4Next.Text = "To continue, click Next."
        '
        'txZip
        '
        Me.txZip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txZip.Border.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txZip.Border.Class = "TextBoxBorder"
        Me.txZip.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txZip.Location = New System.Drawing.Point(84, 178)
        Me.txZip.Name = "txZip"
        Me.txZip.Size = New System.Drawing.Size(63, 21)
        Me.txZip.TabIndex = 7
        Me.txZip.WatermarkText = "ZIP"
        '
        'lb4Title
        '
        Me.lb4Title.AutoSize = True
        Me.lb4Title.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb4Title.Location = New System.Drawing.Point(80, 20)
        Me.lb4Title.Name = "lb4Title"
        Me.lb4Title.Size = New System.Drawing.Size(241, 20)
        Me.lb4Title.TabIndex = 14
        Me.lb4Title.Text = "Please enter your Contact Data"
        '
        'txAddress
        '
        Me.txAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txAddress.Border.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txAddress.Border.Class = "TextBoxBorder"
        Me.txAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txAddress.Location = New System.Drawing.Point(84, 124)
        Me.txAddress.Multiline = True
        Me.txAddress.Name = "txAddress"
        Me.txAddress.Size = New System.Drawing.Size(296, 46)
        Me.txAddress.TabIndex = 6
        Me.txAddress.WatermarkText = "Address"
        '
        'txName2
        '
        Me.txName2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txName2.Border.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txName2.Border.Class = "TextBoxBorder"
        Me.txName2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txName2.Location = New System.Drawing.Point(84, 96)
        Me.txName2.Name = "txName2"
        Me.txName2.Size = New System.Drawing.Size(296, 21)
        Me.txName2.TabIndex = 5
        Me.txName2.WatermarkText = "Last Name"
        '
        'txName1
        '
        Me.txName1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txName1.Border.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txName1.Border.Class = "TextBoxBorder"
        Me.txName1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txName1.Location = New System.Drawing.Point(84, 70)
        Me.txName1.Name = "txName1"
        Me.txName1.Size = New System.Drawing.Size(296, 21)
        Me.txName1.TabIndex = 4
        Me.txName1.WatermarkText = "First Name"
        '
        'WizardPage5
        '
        Me.WizardPage5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage5.AntiAlias = False
        Me.WizardPage5.BackColor = System.Drawing.SystemColors.Window
        Me.WizardPage5.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.WizardPage5.Controls.Add(Me.chCompany)
        Me.WizardPage5.Controls.Add(Me.txTaxNumber)
        Me.WizardPage5.Controls.Add(Me.txVATId)
        Me.WizardPage5.Controls.Add(Me.lb5Title2)
        Me.WizardPage5.Controls.Add(Me.lb5Next)
        Me.WizardPage5.Controls.Add(Me.lb5Title)
        Me.WizardPage5.Controls.Add(Me.txTelefon)
        Me.WizardPage5.Controls.Add(Me.txEmail)
        Me.WizardPage5.Location = New System.Drawing.Point(7, 72)
        Me.WizardPage5.Name = "WizardPage5"
        Me.WizardPage5.PageDescription = "< Wizard step description >"
        Me.WizardPage5.PageTitle = "< Wizard step title >"
        Me.WizardPage5.Size = New System.Drawing.Size(531, 278)
        Me.WizardPage5.TabIndex = 11
        '
        'chCompany
        '
        Me.chCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chCompany.Location = New System.Drawing.Point(84, 188)
        Me.chCompany.Name = "chCompany"
        Me.chCompany.Size = New System.Drawing.Size(104, 20)
        Me.chCompany.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.chCompany.TabIndex = 23
        Me.chCompany.Text = "Company"
        Me.chCompany.Visible = False
        '
        'txTaxNumber
        '
        Me.txTaxNumber.BackgroundStyle.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txTaxNumber.BackgroundStyle.Class = "TextBoxBorder"
        Me.txTaxNumber.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.IncludeLiterals
        Me.txTaxNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTaxNumber.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Default
        Me.txTaxNumber.Location = New System.Drawing.Point(194, 188)
        Me.txTaxNumber.Name = "txTaxNumber"
        Me.txTaxNumber.Size = New System.Drawing.Size(184, 20)
        Me.txTaxNumber.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.txTaxNumber.TabIndex = 22
        Me.txTaxNumber.Text = ""
        Me.txTaxNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txTaxNumber.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludeLiterals
        Me.txTaxNumber.WatermarkText = "Tax Number"
        '
        'txVATId
        '
        Me.txVATId.BackgroundStyle.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txVATId.BackgroundStyle.Class = "TextBoxBorder"
        Me.txVATId.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.IncludeLiterals
        Me.txVATId.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txVATId.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Default
        Me.txVATId.Location = New System.Drawing.Point(84, 162)
        Me.txVATId.Name = "txVATId"
        Me.txVATId.Size = New System.Drawing.Size(294, 20)
        Me.txVATId.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.txVATId.TabIndex = 21
        Me.txVATId.Text = ""
        Me.txVATId.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txVATId.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludeLiterals
        Me.txVATId.WatermarkText = "VAT Id Number"
        '
        'lb5Title2
        '
        Me.lb5Title2.AutoSize = True
        Me.lb5Title2.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb5Title2.Location = New System.Drawing.Point(80, 126)
        Me.lb5Title2.Name = "lb5Title2"
        Me.lb5Title2.Size = New System.Drawing.Size(93, 20)
        Me.lb5Title2.TabIndex = 20
        Me.lb5Title2.Text = "Tax Number"
        '
        'lb5Next
        '
        Me.lb5Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb5Next.BackColor = System.Drawing.Color.Transparent
        Me.lb5Next.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb5Next.Location = New System.Drawing.Point(80, 237)
        Me.lb5Next.Name = "lb5Next"
        Me.lb5Next.Size = New System.Drawing.Size(386, 29)
        Me.lb5Next.TabIndex = 18
        Me.lb5Next.Text = "To continue, click Next."
        '
        'lb5Title
        '
        Me.lb5Title.AutoSize = True
        Me.lb5Title.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb5Title.Location = New System.Drawing.Point(80, 20)
        Me.lb5Title.Name = "lb5Title"
        Me.lb5Title.Size = New System.Drawing.Size(273, 20)
        Me.lb5Title.TabIndex = 17
        Me.lb5Title.Text = "Please complete your Contact Data"
        '
        'txTelefon
        '
        Me.txTelefon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txTelefon.Border.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txTelefon.Border.Class = "TextBoxBorder"
        Me.txTelefon.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTelefon.Location = New System.Drawing.Point(84, 80)
        Me.txTelefon.Name = "txTelefon"
        Me.txTelefon.Size = New System.Drawing.Size(296, 21)
        Me.txTelefon.TabIndex = 5
        Me.txTelefon.WatermarkText = "Telefon Number"
        '
        'txEmail
        '
        Me.txEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txEmail.Border.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.txEmail.Border.Class = "TextBoxBorder"
        Me.txEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEmail.Location = New System.Drawing.Point(84, 54)
        Me.txEmail.Name = "txEmail"
        Me.txEmail.Size = New System.Drawing.Size(296, 21)
        Me.txEmail.TabIndex = 4
        Me.txEmail.WatermarkText = "Email Address"
        '
        'WizardPage6
        '
        Me.WizardPage6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage6.AntiAlias = False
        Me.WizardPage6.BackColor = System.Drawing.SystemColors.Window
        Me.WizardPage6.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.WizardPage6.Controls.Add(Me.lb6Des3)
        Me.WizardPage6.Controls.Add(Me.bMail)
        Me.WizardPage6.Controls.Add(Me.bSave)
        Me.WizardPage6.Controls.Add(Me.bUpload)
        Me.WizardPage6.Controls.Add(Me.lb6Title)
        Me.WizardPage6.Controls.Add(Me.lb6Des2)
        Me.WizardPage6.Controls.Add(Me.lb6Des1)
        Me.WizardPage6.Location = New System.Drawing.Point(7, 72)
        Me.WizardPage6.Name = "WizardPage6"
        Me.WizardPage6.PageDescription = "< Wizard step description >"
        Me.WizardPage6.PageTitle = "< Wizard step title >"
        Me.WizardPage6.Size = New System.Drawing.Size(531, 278)
        Me.WizardPage6.TabIndex = 12
        '
        'lb6Des3
        '
        Me.lb6Des3.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb6Des3.Location = New System.Drawing.Point(79, 192)
        Me.lb6Des3.Name = "lb6Des3"
        Me.lb6Des3.Size = New System.Drawing.Size(449, 22)
        Me.lb6Des3.TabIndex = 26
        Me.lb6Des3.Text = "or send us the file by Email"
        '
        'bMail
        '
        Me.bMail.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bMail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bMail.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.bMail.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bMail.ForeColor = System.Drawing.Color.Black
        Me.bMail.Image = CType(resources.GetObject("bMail.Image"), System.Drawing.Image)
        Me.bMail.Location = New System.Drawing.Point(84, 220)
        Me.bMail.Name = "bMail"
        Me.bMail.Size = New System.Drawing.Size(314, 31)
        Me.bMail.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bMail.TabIndex = 25
        Me.bMail.Text = "Attach to an Email"
        '
        'bSave
        '
        Me.bSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSave.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.bSave.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSave.ForeColor = System.Drawing.Color.Black
        Me.bSave.Image = CType(resources.GetObject("bSave.Image"), System.Drawing.Image)
        Me.bSave.Location = New System.Drawing.Point(81, 152)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(314, 31)
        Me.bSave.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bSave.TabIndex = 23
        Me.bSave.Text = "Save the Registration to disk"
        '
        'bUpload
        '
        Me.bUpload.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bUpload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bUpload.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.bUpload.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bUpload.ForeColor = System.Drawing.Color.Black
        Me.bUpload.Image = CType(resources.GetObject("bUpload.Image"), System.Drawing.Image)
        Me.bUpload.Location = New System.Drawing.Point(84, 82)
        Me.bUpload.Name = "bUpload"
        Me.bUpload.Size = New System.Drawing.Size(314, 31)
        Me.bUpload.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bUpload.TabIndex = 21
        Me.bUpload.Text = "Upload the Registration"
        '
        'lb6Title
        '
        Me.lb6Title.AutoSize = True
        Me.lb6Title.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb6Title.Location = New System.Drawing.Point(80, 9)
        Me.lb6Title.Name = "lb6Title"
        Me.lb6Title.Size = New System.Drawing.Size(161, 18)
        Me.lb6Title.TabIndex = 19
        Me.lb6Title.Text = "Send the Registration"
        '
        'lb6Des2
        '
        Me.lb6Des2.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb6Des2.Location = New System.Drawing.Point(77, 124)
        Me.lb6Des2.Name = "lb6Des2"
        Me.lb6Des2.Size = New System.Drawing.Size(451, 23)
        Me.lb6Des2.TabIndex = 24
        Me.lb6Des2.Text = "Or click below to save it to Disk"
        '
        'lb6Des1
        '
        Me.lb6Des1.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb6Des1.Location = New System.Drawing.Point(80, 36)
        Me.lb6Des1.Name = "lb6Des1"
        Me.lb6Des1.Size = New System.Drawing.Size(364, 48)
        Me.lb6Des1.TabIndex = 22
        Me.lb6Des1.Text = "Click on the button below to send the Registration by Internet"
        '
        'RegistrationWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Wizard1)
        Me.Name = "RegistrationWizard"
        Me.Size = New System.Drawing.Size(545, 408)
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.WizardPage3.PerformLayout()
        Me.WizardPage4.ResumeLayout(False)
        Me.WizardPage4.PerformLayout()
        Me.WizardPage5.ResumeLayout(False)
        Me.WizardPage5.PerformLayout()
        Me.WizardPage6.ResumeLayout(False)
        Me.WizardPage6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As DevComponents.DotNetBar.Wizard
    Friend WithEvents WizardPage1 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents lb1Welcome As System.Windows.Forms.Label
    Friend WithEvents lb1Body As System.Windows.Forms.Label
    Friend WithEvents lb1Next As System.Windows.Forms.Label
    Friend WithEvents WizardPage2 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents WizardPage3 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents lb2Next As System.Windows.Forms.Label
    Friend WithEvents tx2OtherCountry As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents chOtherCountry As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chIT As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chAT As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chDE As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents lb2Title As System.Windows.Forms.Label
    Friend WithEvents chFirm As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chPrivate As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents ch3OtherFirmType As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents lb3Next As System.Windows.Forms.Label
    Friend WithEvents lb3Title As System.Windows.Forms.Label
    Friend WithEvents WizardPage4 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents lb4Next As System.Windows.Forms.Label
    Friend WithEvents lb4Title As System.Windows.Forms.Label
    Friend WithEvents txZip As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txAddress As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txName2 As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txName1 As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txCity As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents WizardPage5 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents lb5Next As System.Windows.Forms.Label
    Friend WithEvents lb5Title As System.Windows.Forms.Label
    Friend WithEvents txTelefon As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txEmail As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents WizardPage6 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents lb6Title As System.Windows.Forms.Label
    Friend WithEvents bUpload As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lb6Des2 As System.Windows.Forms.Label
    Friend WithEvents bSave As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lb6Des1 As System.Windows.Forms.Label
    Friend WithEvents tx3OtherFirmType As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents lb5Title2 As System.Windows.Forms.Label
    Friend WithEvents txVATId As DevComponents.DotNetBar.Controls.MaskedTextBoxAdv
    Friend WithEvents txTaxNumber As DevComponents.DotNetBar.Controls.MaskedTextBoxAdv
    Friend WithEvents chCompany As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents lbLanguage As System.Windows.Forms.Label
    Friend WithEvents cbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents bOpen As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lb1OpenText As System.Windows.Forms.Label
    Friend WithEvents lb3Title2 As System.Windows.Forms.Label
    Friend WithEvents bMail As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lb6Des3 As System.Windows.Forms.Label
End Class
End Namespace
