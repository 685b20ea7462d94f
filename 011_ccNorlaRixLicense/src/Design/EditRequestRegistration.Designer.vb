Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditRequestRegistration
    Inherits System.Windows.Forms.UserControl

    'UserControl1 überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditRequestRegistration))
        Me.lbRegisterNow = New System.Windows.Forms.Label
        Me.lbDescription = New System.Windows.Forms.Label
        Me.lbTitel = New System.Windows.Forms.Label
        Me.lbLicenseInfo = New System.Windows.Forms.Label
        Me.lbCopyright = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LabelImage = New System.Windows.Forms.Label
        Me.bRegister = New DevComponents.DotNetBar.ButtonX
        Me.SuspendLayout()
        '
        'lbRegisterNow
        '
        Me.lbRegisterNow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbRegisterNow.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRegisterNow.Location = New System.Drawing.Point(98, 126)
        Me.lbRegisterNow.Name = "lbRegisterNow"
        Me.lbRegisterNow.Size = New System.Drawing.Size(485, 47)
        Me.lbRegisterNow.TabIndex = 7
        Me.lbRegisterNow.Text = "You may register it online or send the registration file to your vendor"
        '
        'lbDescription
        '
        Me.lbDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDescription.BackColor = System.Drawing.SystemColors.Window
        Me.lbDescription.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbDescription.Location = New System.Drawing.Point(98, 66)
        Me.lbDescription.Name = "lbDescription"
        Me.lbDescription.Size = New System.Drawing.Size(485, 64)
        Me.lbDescription.TabIndex = 6
        Me.lbDescription.Text = "The application needs to be registered. After the registration it will run for 3" & _
            "0 days after installation as a Demo"
        '
        'lbTitel
        '
        Me.lbTitel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTitel.Font = New System.Drawing.Font("Century Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitel.Location = New System.Drawing.Point(98, 11)
        Me.lbTitel.Name = "lbTitel"
        Me.lbTitel.Size = New System.Drawing.Size(481, 24)
        Me.lbTitel.TabIndex = 5
        Me.lbTitel.Text = "JALMETO Document Writer"
        '
        'lbLicenseInfo
        '
        Me.lbLicenseInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbLicenseInfo.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbLicenseInfo.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lbLicenseInfo.Location = New System.Drawing.Point(98, 236)
        Me.lbLicenseInfo.Name = "lbLicenseInfo"
        Me.lbLicenseInfo.Size = New System.Drawing.Size(485, 68)
        Me.lbLicenseInfo.TabIndex = 11
        Me.lbLicenseInfo.Text = "If you register and purchase a License, you can download it within the applicatio" & _
            "n without the need of reinstalling it"
        '
        'lbCopyright
        '
        Me.lbCopyright.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCopyright.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCopyright.Location = New System.Drawing.Point(98, 35)
        Me.lbCopyright.Name = "lbCopyright"
        Me.lbCopyright.Size = New System.Drawing.Size(462, 19)
        Me.lbCopyright.TabIndex = 15
        Me.lbCopyright.Text = "Copyright by NorlaRix 2009"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label1.Location = New System.Drawing.Point(50, 238)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 31)
        Me.Label1.TabIndex = 13
        '
        'LabelImage
        '
        Me.LabelImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelImage.Image = Global.cc.NorlaRix.License.My.Resources.Resources.License64
        Me.LabelImage.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.LabelImage.Location = New System.Drawing.Point(4, 0)
        Me.LabelImage.Name = "LabelImage"
        Me.LabelImage.Size = New System.Drawing.Size(69, 73)
        Me.LabelImage.TabIndex = 8
        '
        'bRegister
        '
        Me.bRegister.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bRegister.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bRegister.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bRegister.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bRegister.ForeColor = System.Drawing.Color.Black
        Me.bRegister.Image = CType(resources.GetObject("bRegister.Image"), System.Drawing.Image)
        Me.bRegister.Location = New System.Drawing.Point(372, 180)
        Me.bRegister.Name = "bRegister"
        Me.bRegister.Size = New System.Drawing.Size(210, 31)
        Me.bRegister.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bRegister.TabIndex = 25
        Me.bRegister.Text = "Register now"
        '
        'EditRequestRegistration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.bRegister)
        Me.Controls.Add(Me.lbCopyright)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbLicenseInfo)
        Me.Controls.Add(Me.LabelImage)
        Me.Controls.Add(Me.lbRegisterNow)
        Me.Controls.Add(Me.lbDescription)
        Me.Controls.Add(Me.lbTitel)
        Me.Name = "EditRequestRegistration"
        Me.Size = New System.Drawing.Size(600, 330)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelImage As System.Windows.Forms.Label
    Friend WithEvents lbRegisterNow As System.Windows.Forms.Label
    Friend WithEvents lbDescription As System.Windows.Forms.Label
    Friend WithEvents lbTitel As System.Windows.Forms.Label
    Friend WithEvents lbLicenseInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbCopyright As System.Windows.Forms.Label
    Friend WithEvents bRegister As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
