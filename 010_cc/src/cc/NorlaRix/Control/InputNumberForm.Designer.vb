Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputNumberForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.lbInfo = New System.Windows.Forms.Label
        Me.txNumber = New cc.NorlaRix.Control.DecimalField
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(181, 43)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(181, 72)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(163, 63)
        Me.lbInfo.TabIndex = 1
        Me.lbInfo.Text = "Info"
        '
        'txNumber
        '
        Me.txNumber.AutoFocusDropDownControl = True
        '
        '
        '
        Me.txNumber.BackgroundStyle.Class = "TextBoxBorder"
        Me.txNumber.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txNumber.ButtonClear.Tooltip = ""
        Me.txNumber.ButtonCustom.Tooltip = ""
        Me.txNumber.ButtonCustom2.Tooltip = ""
        Me.txNumber.ButtonDropDown.Tooltip = ""
        Me.txNumber.DecimalPlaces = 0
        Me.txNumber.IsFixedDecimals = True
        Me.txNumber.IsFontBold = False
        Me.txNumber.IsKeepZero = False
        Me.txNumber.IsReadOnly = False
        Me.txNumber.Location = New System.Drawing.Point(12, 76)
        Me.txNumber.MaxValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.txNumber.MinValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.txNumber.Name = "txNumber"
        Me.txNumber.Size = New System.Drawing.Size(121, 19)
        Me.txNumber.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.txNumber.TabIndex = 0
        Me.txNumber.UnitText = Nothing
        Me.txNumber.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'InputNumberForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(260, 115)
        Me.Controls.Add(Me.txNumber)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lbInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InputNumberForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Number input"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Public WithEvents txNumber As DecimalField

End Class
End Namespace
