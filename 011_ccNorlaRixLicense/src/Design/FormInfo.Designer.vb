Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInfo))
        Me.EditInfo1 = New cc.NorlaRix.License.Design.EditInfo
        Me.bCancel = New DevComponents.DotNetBar.ButtonX
        Me.SuspendLayout()
        '
        'EditInfo1
        '
        Me.EditInfo1.BackColor = System.Drawing.SystemColors.Window
        Me.EditInfo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditInfo1.Location = New System.Drawing.Point(0, 0)
        Me.EditInfo1.Name = "EditInfo1"
        Me.EditInfo1.Size = New System.Drawing.Size(500, 462)
        Me.EditInfo1.TabIndex = 0
        '
        'bCancel
        '
        Me.bCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bCancel.BackColor = System.Drawing.SystemColors.Window
        Me.bCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Font = New System.Drawing.Font("Century Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bCancel.ForeColor = System.Drawing.Color.Black
        Me.bCancel.Image = CType(resources.GetObject("bCancel.Image"), System.Drawing.Image)
        Me.bCancel.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.bCancel.Location = New System.Drawing.Point(313, 418)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(163, 26)
        Me.bCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bCancel.TabIndex = 1
        Me.bCancel.Text = "Cancel"
        Me.bCancel.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Right
        '
        'FormInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(500, 462)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.EditInfo1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Registration Info"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditInfo1 As cc.NorlaRix.License.Design.EditInfo
    Friend WithEvents bCancel As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
