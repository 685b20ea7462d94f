Namespace cc.NorlaRix.Control
Partial Class TitleField

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TitleField
        '
        Me.CanvasColor = System.Drawing.SystemColors.Control
        Me.ColorSchemeStyle = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Name = "TitleField"
        Me.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Style.GradientAngle = 90
        Me.Style.MarginLeft = 4
        Me.Text = "Title"
        Me.Size = New System.Drawing.Size(200, 20)
        Me.Visible = True
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
