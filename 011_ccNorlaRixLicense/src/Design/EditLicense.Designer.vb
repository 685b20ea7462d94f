Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditLicense
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvData = New System.Windows.Forms.ListView
        Me.chField = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvData
        '
        Me.lvData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chField, Me.chValue})
        Me.lvData.FullRowSelect = True
        Me.lvData.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvData.Location = New System.Drawing.Point(12, 12)
        Me.lvData.Name = "lvData"
        Me.lvData.Size = New System.Drawing.Size(476, 380)
        Me.lvData.TabIndex = 0
        Me.lvData.View = System.Windows.Forms.View.Details
        '
        'chField
        '
        Me.chField.Text = "Item"
        Me.chField.Width = 180
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        Me.chValue.Width = 270
        '
        'EditLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.lvData)
        Me.Name = "EditLicense"
        Me.Size = New System.Drawing.Size(500, 404)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvData As System.Windows.Forms.ListView
    Friend WithEvents chField As System.Windows.Forms.ColumnHeader
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
End Class
End Namespace
