Imports cc.NorlaRix
Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AITemplatesControl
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
        Me.AiTemplateElementsEditor = New cc.NorlaRix.Control.AITemplateElementsEditor()
        Me.SuspendLayout()
        '
        'AiTemplateElementsEditor
        '
        Me.AiTemplateElementsEditor.AutoScroll = True
        '
        '
        '
        Me.AiTemplateElementsEditor.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderBottomWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderLeftWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderRightWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiTemplateElementsEditor.BackgroundStyle.BorderTopWidth = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.Class = "ItemPanel"
        Me.AiTemplateElementsEditor.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingBottom = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingLeft = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingRight = 1
        Me.AiTemplateElementsEditor.BackgroundStyle.PaddingTop = 1
        Me.AiTemplateElementsEditor.ContainerControlProcessDialogKey = True
        Me.AiTemplateElementsEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AiTemplateElementsEditor.DragDropSupport = True
        Me.AiTemplateElementsEditor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AiTemplateElementsEditor.ItemWidth = 120
        Me.AiTemplateElementsEditor.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AiTemplateElementsEditor.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AiTemplateElementsEditor.Location = New System.Drawing.Point(0, 0)
        Me.AiTemplateElementsEditor.Name = "AiTemplateElementsEditor"
        Me.AiTemplateElementsEditor.ReserveLeftSpace = False
        Me.AiTemplateElementsEditor.Size = New System.Drawing.Size(1257, 725)
        Me.AiTemplateElementsEditor.TabIndex = 7
        Me.AiTemplateElementsEditor.Text = "AiTemplateElementsEditor1"
        '
        'AITemplatesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AiTemplateElementsEditor)
        Me.Name = "AITemplatesControl"
        Me.Size = New System.Drawing.Size(1257, 725)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AiTemplateElementsEditor As AITemplateElementsEditor
End Class
End Namespace
