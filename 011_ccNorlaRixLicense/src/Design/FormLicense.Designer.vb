Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLicense
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLicense))
        Me.bCancel = New DevComponents.DotNetBar.ButtonX
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.bSave = New DevComponents.DotNetBar.ButtonX
        Me.bMail = New DevComponents.DotNetBar.ButtonX
        Me.bPrivacy = New DevComponents.DotNetBar.ButtonX
        Me.EditLicense1 = New cc.NorlaRix.License.Design.EditLicense
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bCancel
        '
        Me.bCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bCancel.BackColor = System.Drawing.Color.Transparent
        Me.bCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Font = New System.Drawing.Font("Century Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bCancel.ForeColor = System.Drawing.Color.Black
        Me.bCancel.Image = CType(resources.GetObject("bCancel.Image"), System.Drawing.Image)
        Me.bCancel.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bCancel.Location = New System.Drawing.Point(372, 33)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(276, 24)
        Me.bCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bCancel.TabIndex = 0
        Me.bCancel.Text = "Cancel"
        Me.bCancel.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Right
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.Controls.Add(Me.bSave)
        Me.PanelEx1.Controls.Add(Me.bCancel)
        Me.PanelEx1.Controls.Add(Me.bMail)
        Me.PanelEx1.Controls.Add(Me.bPrivacy)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelEx1.Location = New System.Drawing.Point(0, 451)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(660, 64)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.TabBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 360
        Me.PanelEx1.TabIndex = 56
        '
        'bSave
        '
        Me.bSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bSave.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bSave.Font = New System.Drawing.Font("Century Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSave.ForeColor = System.Drawing.Color.Black
        Me.bSave.Image = CType(resources.GetObject("bSave.Image"), System.Drawing.Image)
        Me.bSave.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bSave.Location = New System.Drawing.Point(6, 7)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(339, 24)
        Me.bSave.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bSave.TabIndex = 46
        Me.bSave.Text = "Save the Registration to disk"
        Me.bSave.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Right
        '
        'bMail
        '
        Me.bMail.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bMail.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bMail.Font = New System.Drawing.Font("Century Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bMail.ForeColor = System.Drawing.Color.Black
        Me.bMail.Image = CType(resources.GetObject("bMail.Image"), System.Drawing.Image)
        Me.bMail.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bMail.Location = New System.Drawing.Point(6, 33)
        Me.bMail.Name = "bMail"
        Me.bMail.Size = New System.Drawing.Size(339, 24)
        Me.bMail.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bMail.TabIndex = 47
        Me.bMail.Text = "Attach to an Email"
        Me.bMail.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Right
        '
        'bPrivacy
        '
        Me.bPrivacy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bPrivacy.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bPrivacy.Font = New System.Drawing.Font("Century Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bPrivacy.ForeColor = System.Drawing.Color.Black
        Me.bPrivacy.Image = CType(resources.GetObject("bPrivacy.Image"), System.Drawing.Image)
        Me.bPrivacy.Location = New System.Drawing.Point(372, 7)
        Me.bPrivacy.Name = "bPrivacy"
        Me.bPrivacy.Size = New System.Drawing.Size(276, 24)
        Me.bPrivacy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bPrivacy.TabIndex = 49
        Me.bPrivacy.Text = "Read our Privacy statement"
        Me.bPrivacy.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'EditLicense1
        '
        Me.EditLicense1.BackColor = System.Drawing.SystemColors.Window
        Me.EditLicense1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditLicense1.IsShowLicense = False
        Me.EditLicense1.Location = New System.Drawing.Point(0, 0)
        Me.EditLicense1.Name = "EditLicense1"
        Me.EditLicense1.Size = New System.Drawing.Size(660, 515)
        Me.EditLicense1.TabIndex = 1
        '
        'FormLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(660, 515)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.EditLicense1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License"
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditLicense1 As cc.NorlaRix.License.Design.EditLicense
    Friend WithEvents bCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents bSave As DevComponents.DotNetBar.ButtonX
    Friend WithEvents bMail As DevComponents.DotNetBar.ButtonX
    Friend WithEvents bPrivacy As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
