Imports cc.NorlaRix.AI

Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AIProfilesControl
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
        Me.AiProfileElementsEditor = New cc.NorlaRix.Control.AIProfileElementsEditor()
        Me.SuspendLayout()
        '
        'AiProfileElementsEditor
        '
        Me.AiProfileElementsEditor.AutoScroll = True
        '
        '
        '
        Me.AiProfileElementsEditor.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.AiProfileElementsEditor.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiProfileElementsEditor.BackgroundStyle.BorderBottomWidth = 1
        Me.AiProfileElementsEditor.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.AiProfileElementsEditor.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiProfileElementsEditor.BackgroundStyle.BorderLeftWidth = 1
        Me.AiProfileElementsEditor.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiProfileElementsEditor.BackgroundStyle.BorderRightWidth = 1
        Me.AiProfileElementsEditor.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.AiProfileElementsEditor.BackgroundStyle.BorderTopWidth = 1
        Me.AiProfileElementsEditor.BackgroundStyle.Class = "ItemPanel"
        Me.AiProfileElementsEditor.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AiProfileElementsEditor.BackgroundStyle.PaddingBottom = 1
        Me.AiProfileElementsEditor.BackgroundStyle.PaddingLeft = 1
        Me.AiProfileElementsEditor.BackgroundStyle.PaddingRight = 1
        Me.AiProfileElementsEditor.BackgroundStyle.PaddingTop = 1
        Me.AiProfileElementsEditor.ContainerControlProcessDialogKey = True
        Me.AiProfileElementsEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AiProfileElementsEditor.DragDropSupport = True
        Me.AiProfileElementsEditor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AiProfileElementsEditor.ItemWidth = 120
        Me.AiProfileElementsEditor.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.AiProfileElementsEditor.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AiProfileElementsEditor.Location = New System.Drawing.Point(0, 0)
        Me.AiProfileElementsEditor.Name = "AiProfileElementsEditor"
        Me.AiProfileElementsEditor.ReserveLeftSpace = False
        Me.AiProfileElementsEditor.Size = New System.Drawing.Size(1257, 725)
        Me.AiProfileElementsEditor.TabIndex = 7
        Me.AiProfileElementsEditor.Text = "AiProfileElementsEditor1"
        '
        'AIProfilesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AiProfileElementsEditor)
        Me.Name = "AIProfilesControl"
        Me.Size = New System.Drawing.Size(1257, 725)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AiProfileElementsEditor As AIProfileElementsEditor

End Class
End Namespace
