Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FoldingPanelItem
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
        Me.bExpand = New DevComponents.DotNetBar.ButtonX
        Me.bClose = New DevComponents.DotNetBar.ButtonX
        Me.lbText = New DevComponents.DotNetBar.LabelX
        Me.SuspendLayout()
        '
        'bExpand
        '
        Me.bExpand.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bExpand.AutoCheckOnClick = True
        Me.bExpand.BackColor = System.Drawing.Color.Transparent
        Me.bExpand.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bExpand.Location = New System.Drawing.Point(3, 0)
        Me.bExpand.Name = "bExpand"
        Me.bExpand.Size = New System.Drawing.Size(20, 20)
        Me.bExpand.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bExpand.TabIndex = 0
        Me.bExpand.Visible = False
        '
        'bClose
        '
        Me.bClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bClose.BackColor = System.Drawing.Color.Transparent
        Me.bClose.ColorTable = CType(8, DevComponents.DotNetBar.eButtonColor)
        Me.bClose.Image = Global.My.Resources.Resources.close24i
        Me.bClose.Location = New System.Drawing.Point(769, 1)
        Me.bClose.Name = "bClose"
        Me.bClose.Size = New System.Drawing.Size(22, 20)
        Me.bClose.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.bClose.TabIndex = 2
        Me.bClose.Visible = False
        '
        'lbText
        '
        Me.lbText.BackColor = System.Drawing.Color.Gainsboro
        '
        '
        '
        Me.lbText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbText.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lbText.Image = Global.My.Resources.Resources.navigate_down16i
        Me.lbText.ImageTextSpacing = 5
        Me.lbText.Location = New System.Drawing.Point(0, 0)
        Me.lbText.Name = "lbText"
        Me.lbText.PaddingTop = 2
        Me.lbText.Size = New System.Drawing.Size(792, 22)
        Me.lbText.TabIndex = 295
        Me.lbText.Text = "Header"
        Me.lbText.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'FoldingPanelItem
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.bClose)
        Me.Controls.Add(Me.lbText)
        Me.Controls.Add(Me.bExpand)
        Me.Name = "FoldingPanelItem"
        Me.Size = New System.Drawing.Size(792, 22)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents bExpand As DevComponents.DotNetBar.ButtonX
    Public WithEvents lbText As DevComponents.DotNetBar.LabelX
    Public WithEvents bClose As DevComponents.DotNetBar.ButtonX

End Class
End Namespace
