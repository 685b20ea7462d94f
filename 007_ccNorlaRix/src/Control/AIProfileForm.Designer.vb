Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AIProfileForm
    Inherits cc.NorlaRix.Control.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.bSave = New cc.NorlaRix.Control.ValOkButton()
        Me.bCancel = New cc.NorlaRix.Control.DCButtonX()
        Me.bDelete = New cc.NorlaRix.Control.DCButtonX()
        Me.bAdd = New cc.NorlaRix.Control.DCButtonX()
        Me.bUp = New cc.NorlaRix.Control.DCButtonX()
        Me.bDown = New cc.NorlaRix.Control.DCButtonX()
        Me.lbDark = New System.Windows.Forms.Label()
        Me.AIProfileEditor1 = New cc.NorlaRix.Control.AIProfileEditor()
        Me.SuspendLayout()
        '
        'bSave
        '
        Me.bSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSave.BackColor = System.Drawing.Color.Yellow
        Me.bSave.BorderColor = System.Drawing.Color.Transparent
        Me.bSave.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bSave.Image = Global.cc.NorlaRix.My.Resources.Resources.Ok24green
        Me.bSave.ImagePredefined = cc.NorlaRix.Control.DCButtonX.PredefinedImages.Accept
        Me.bSave.IsBold = False
        Me.bSave.IsBorder = False
        Me.bSave.Location = New System.Drawing.Point(815, 2)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(120, 36)
        Me.bSave.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bSave.StyleType = CType(0, cc.NorlaRix.Control.DCButtonX.StyleTypes)
        Me.bSave.TabIndex = 0
        Me.bSave.Text = "OK"
        Me.bSave.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Center
        '
        'bCancel
        '
        Me.bCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCancel.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.bCancel.BorderColor = System.Drawing.Color.Empty
        Me.bCancel.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.ImagePredefined = cc.NorlaRix.Control.DCButtonX.PredefinedImages.None
        Me.bCancel.IsBold = False
        Me.bCancel.IsBorder = False
        Me.bCancel.Location = New System.Drawing.Point(534, 232)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(120, 36)
        Me.bCancel.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bCancel.StyleType = CType(0, cc.NorlaRix.Control.DCButtonX.StyleTypes)
        Me.bCancel.TabIndex = 1
        Me.bCancel.Text = "Cancel"
        '
        'bDelete
        '
        Me.bDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDelete.BackColor = System.Drawing.SystemColors.Control
        Me.bDelete.BorderColor = System.Drawing.Color.Transparent
        Me.bDelete.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bDelete.Image = Global.cc.NorlaRix.My.Resources.Resources.Delete24is
        Me.bDelete.ImagePredefined = cc.NorlaRix.Control.DCButtonX.PredefinedImages.None
        Me.bDelete.IsBold = False
        Me.bDelete.IsBorder = False
        Me.bDelete.Location = New System.Drawing.Point(815, 78)
        Me.bDelete.Name = "bDelete"
        Me.bDelete.Size = New System.Drawing.Size(120, 36)
        Me.bDelete.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bDelete.StyleType = CType(0, cc.NorlaRix.Control.DCButtonX.StyleTypes)
        Me.bDelete.TabIndex = 2
        Me.bDelete.Text = "Delete"
        Me.bDelete.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Center
        '
        'bAdd
        '
        Me.bAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAdd.BackColor = System.Drawing.SystemColors.Control
        Me.bAdd.BorderColor = System.Drawing.Color.Transparent
        Me.bAdd.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bAdd.Image = Global.cc.NorlaRix.My.Resources.Resources.MyAdd24is
        Me.bAdd.ImagePredefined = cc.NorlaRix.Control.DCButtonX.PredefinedImages.None
        Me.bAdd.IsBold = False
        Me.bAdd.IsBorder = False
        Me.bAdd.Location = New System.Drawing.Point(815, 40)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(120, 36)
        Me.bAdd.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bAdd.StyleType = CType(0, cc.NorlaRix.Control.DCButtonX.StyleTypes)
        Me.bAdd.TabIndex = 3
        Me.bAdd.Text = "Add"
        Me.bAdd.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Center
        '
        'bUp
        '
        Me.bUp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bUp.BackColor = System.Drawing.SystemColors.Control
        Me.bUp.BorderColor = System.Drawing.Color.Transparent
        Me.bUp.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bUp.Image = Global.cc.NorlaRix.My.Resources.Resources.arrow_up24is
        Me.bUp.ImagePredefined = cc.NorlaRix.Control.DCButtonX.PredefinedImages.None
        Me.bUp.IsBold = False
        Me.bUp.IsBorder = False
        Me.bUp.Location = New System.Drawing.Point(815, 116)
        Me.bUp.Name = "bUp"
        Me.bUp.Size = New System.Drawing.Size(120, 36)
        Me.bUp.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bUp.StyleType = CType(0, cc.NorlaRix.Control.DCButtonX.StyleTypes)
        Me.bUp.TabIndex = 4
        Me.bUp.Text = "Up"
        Me.bUp.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Center
        '
        'bDown
        '
        Me.bDown.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDown.BackColor = System.Drawing.SystemColors.Control
        Me.bDown.BorderColor = System.Drawing.Color.Transparent
        Me.bDown.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bDown.Image = Global.cc.NorlaRix.My.Resources.Resources.arrow_down24is
        Me.bDown.ImagePredefined = cc.NorlaRix.Control.DCButtonX.PredefinedImages.None
        Me.bDown.IsBold = False
        Me.bDown.IsBorder = False
        Me.bDown.Location = New System.Drawing.Point(815, 154)
        Me.bDown.Name = "bDown"
        Me.bDown.Size = New System.Drawing.Size(120, 36)
        Me.bDown.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bDown.StyleType = CType(0, cc.NorlaRix.Control.DCButtonX.StyleTypes)
        Me.bDown.TabIndex = 5
        Me.bDown.Text = "Down"
        Me.bDown.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Center
        '
        'lbDark
        '
        Me.lbDark.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.lbDark.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbDark.Location = New System.Drawing.Point(813, 0)
        Me.lbDark.Name = "lbDark"
        Me.lbDark.Size = New System.Drawing.Size(124, 573)
        Me.lbDark.TabIndex = 6
        '
        'AIProfileEditor1
        '
        Me.AIProfileEditor1.Location = New System.Drawing.Point(12, 12)
        Me.AIProfileEditor1.Name = "AIProfileEditor1"
        Me.AIProfileEditor1.Size = New System.Drawing.Size(800, 561)
        Me.AIProfileEditor1.TabIndex = 0
        '
        'AIProfileForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(937, 573)
        Me.Controls.Add(Me.bDown)
        Me.Controls.Add(Me.bUp)
        Me.Controls.Add(Me.AIProfileEditor1)
        Me.Controls.Add(Me.bAdd)
        Me.Controls.Add(Me.bDelete)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bSave)
        Me.Controls.Add(Me.lbDark)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AIProfileForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AIProfileForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bSave As ValOkButton
    Friend WithEvents bCancel As DCButtonX
    Friend WithEvents AIProfileEditor1 As AIProfileEditor
    Friend WithEvents bDelete As DCButtonX
    Friend WithEvents bAdd As DCButtonX
    Friend WithEvents bUp As DCButtonX
    Friend WithEvents bDown As DCButtonX
    Friend WithEvents lbDark As Label
End Class
End Namespace
