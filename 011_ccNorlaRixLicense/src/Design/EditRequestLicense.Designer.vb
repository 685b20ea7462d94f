Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditRequestLicense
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditRequestLicense))
        Me.lbCopyright = New System.Windows.Forms.Label()
        Me.LabelImage = New System.Windows.Forms.Label()
        Me.lbAddress = New System.Windows.Forms.Label()
        Me.lbDescription = New System.Windows.Forms.Label()
        Me.lbTitel = New System.Windows.Forms.Label()
        Me.lbOpenFile = New System.Windows.Forms.Label()
        Me.lbContact = New System.Windows.Forms.Label()
        Me.lbDaysLeft = New System.Windows.Forms.Label()
        Me.lbEmail = New DevComponents.DotNetBar.LabelX()
        Me.lbPhone = New DevComponents.DotNetBar.LabelX()
        Me.bDownLoad = New DevComponents.DotNetBar.ButtonX()
        Me.bOpenFile = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'lbCopyright
        '
        Me.lbCopyright.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCopyright.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCopyright.Location = New System.Drawing.Point(98, 35)
        Me.lbCopyright.Name = "lbCopyright"
        Me.lbCopyright.Size = New System.Drawing.Size(462, 19)
        Me.lbCopyright.TabIndex = 23
        Me.lbCopyright.Text = "Copyright by NorlaRix 2009"
        '
        'LabelImage
        '
        Me.LabelImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelImage.Image = Global.cc.NorlaRix.License.My.Resources.Resources.License64
        Me.LabelImage.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.LabelImage.Location = New System.Drawing.Point(4, 0)
        Me.LabelImage.Name = "LabelImage"
        Me.LabelImage.Size = New System.Drawing.Size(69, 73)
        Me.LabelImage.TabIndex = 19
        '
        'lbAddress
        '
        Me.lbAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbAddress.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAddress.Location = New System.Drawing.Point(98, 137)
        Me.lbAddress.Name = "lbAddress"
        Me.lbAddress.Size = New System.Drawing.Size(96, 24)
        Me.lbAddress.TabIndex = 18
        Me.lbAddress.Text = "NorlaRix "
        '
        'lbDescription
        '
        Me.lbDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDescription.BackColor = System.Drawing.SystemColors.Window
        Me.lbDescription.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbDescription.Location = New System.Drawing.Point(98, 62)
        Me.lbDescription.Name = "lbDescription"
        Me.lbDescription.Size = New System.Drawing.Size(485, 64)
        Me.lbDescription.TabIndex = 17
        Me.lbDescription.Text = "Your application is not yet licensed and will work for 14 days. You may try to do" & _
            "wnload your license from the Internet or contact your seller"
        '
        'lbTitel
        '
        Me.lbTitel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTitel.Font = New System.Drawing.Font("Century Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitel.Location = New System.Drawing.Point(98, 11)
        Me.lbTitel.Name = "lbTitel"
        Me.lbTitel.Size = New System.Drawing.Size(481, 24)
        Me.lbTitel.TabIndex = 16
        Me.lbTitel.Text = "JALMETO Document Writer"
        '
        'lbOpenFile
        '
        Me.lbOpenFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbOpenFile.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbOpenFile.Location = New System.Drawing.Point(98, 242)
        Me.lbOpenFile.Name = "lbOpenFile"
        Me.lbOpenFile.Size = New System.Drawing.Size(268, 98)
        Me.lbOpenFile.TabIndex = 25
        Me.lbOpenFile.Text = "If you got your License as a file you may open it here"
        '
        'lbContact
        '
        Me.lbContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbContact.Font = New System.Drawing.Font("Century Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbContact.Location = New System.Drawing.Point(185, 141)
        Me.lbContact.Name = "lbContact"
        Me.lbContact.Size = New System.Drawing.Size(398, 38)
        Me.lbContact.TabIndex = 26
        Me.lbContact.Text = "d. Example Person" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sample Street 1, 00000 Sampletown (Italy)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lbDaysLeft
        '
        Me.lbDaysLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDaysLeft.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDaysLeft.Location = New System.Drawing.Point(98, 318)
        Me.lbDaysLeft.Name = "lbDaysLeft"
        Me.lbDaysLeft.Size = New System.Drawing.Size(268, 27)
        Me.lbDaysLeft.TabIndex = 27
        Me.lbDaysLeft.Text = "Left 20 days of 30"
        '
        'lbEmail
        '
        Me.lbEmail.BackColor = System.Drawing.SystemColors.Window
        Me.lbEmail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbEmail.Font = New System.Drawing.Font("Century Gothic", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEmail.Image = CType(resources.GetObject("lbEmail.Image"), System.Drawing.Image)
        Me.lbEmail.Location = New System.Drawing.Point(185, 198)
        Me.lbEmail.Name = "lbEmail"
        Me.lbEmail.Size = New System.Drawing.Size(176, 23)
        Me.lbEmail.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.lbEmail.TabIndex = 29
        Me.lbEmail.Text = "info@vendor.example"
        '
        'lbPhone
        '
        Me.lbPhone.BackColor = System.Drawing.SystemColors.Window
        Me.lbPhone.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbPhone.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPhone.Image = CType(resources.GetObject("lbPhone.Image"), System.Drawing.Image)
        Me.lbPhone.Location = New System.Drawing.Point(185, 176)
        Me.lbPhone.Name = "lbPhone"
        Me.lbPhone.Size = New System.Drawing.Size(176, 23)
        Me.lbPhone.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.lbPhone.TabIndex = 30
        Me.lbPhone.Text = "+39 0000 000 000"
        '
        'bDownLoad
        '
        Me.bDownLoad.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bDownLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDownLoad.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.bDownLoad.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDownLoad.ForeColor = System.Drawing.Color.Black
        Me.bDownLoad.Image = CType(resources.GetObject("bDownLoad.Image"), System.Drawing.Image)
        Me.bDownLoad.Location = New System.Drawing.Point(372, 181)
        Me.bDownLoad.Name = "bDownLoad"
        Me.bDownLoad.Size = New System.Drawing.Size(210, 40)
        Me.bDownLoad.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bDownLoad.TabIndex = 31
        Me.bDownLoad.Text = "Download the License"
        '
        'bOpenFile
        '
        Me.bOpenFile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bOpenFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bOpenFile.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.bOpenFile.Font = New System.Drawing.Font("Century Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bOpenFile.ForeColor = System.Drawing.Color.Black
        Me.bOpenFile.Image = CType(resources.GetObject("bOpenFile.Image"), System.Drawing.Image)
        Me.bOpenFile.Location = New System.Drawing.Point(372, 244)
        Me.bOpenFile.Name = "bOpenFile"
        Me.bOpenFile.Size = New System.Drawing.Size(210, 43)
        Me.bOpenFile.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bOpenFile.TabIndex = 32
        Me.bOpenFile.Text = "Insert License from File"
        '
        'EditRequestLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.bOpenFile)
        Me.Controls.Add(Me.bDownLoad)
        Me.Controls.Add(Me.lbPhone)
        Me.Controls.Add(Me.lbEmail)
        Me.Controls.Add(Me.lbDaysLeft)
        Me.Controls.Add(Me.lbContact)
        Me.Controls.Add(Me.lbCopyright)
        Me.Controls.Add(Me.LabelImage)
        Me.Controls.Add(Me.lbAddress)
        Me.Controls.Add(Me.lbDescription)
        Me.Controls.Add(Me.lbTitel)
        Me.Controls.Add(Me.lbOpenFile)
        Me.Name = "EditRequestLicense"
        Me.Size = New System.Drawing.Size(600, 340)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbCopyright As System.Windows.Forms.Label
    Friend WithEvents LabelImage As System.Windows.Forms.Label
    Friend WithEvents lbAddress As System.Windows.Forms.Label
    Friend WithEvents lbDescription As System.Windows.Forms.Label
    Friend WithEvents lbTitel As System.Windows.Forms.Label
    Friend WithEvents lbOpenFile As System.Windows.Forms.Label
    Friend WithEvents lbContact As System.Windows.Forms.Label
    Friend WithEvents lbDaysLeft As System.Windows.Forms.Label
    Friend WithEvents lbEmail As DevComponents.DotNetBar.LabelX
    Friend WithEvents lbPhone As DevComponents.DotNetBar.LabelX
    Friend WithEvents bDownLoad As DevComponents.DotNetBar.ButtonX
    Friend WithEvents bOpenFile As DevComponents.DotNetBar.ButtonX

End Class
End Namespace
