Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageControlSizingEditor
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
        Me.SliderCompression = New DevComponents.DotNetBar.Controls.RangeSlider()
        Me.lbCompress = New System.Windows.Forms.Label()
        Me.lbSize = New System.Windows.Forms.Label()
        Me.lbKB = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'SliderCompression
        '
        Me.SliderCompression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SliderCompression.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SliderCompression.Location = New System.Drawing.Point(0, -2)
        Me.SliderCompression.Maximum = 100
        Me.SliderCompression.Name = "SliderCompression"
        Me.SliderCompression.RangeButtonSize = New System.Drawing.Size(24, 17)
        Me.SliderCompression.RangeLineHeight = 19
        Me.SliderCompression.RangeTooltipFormat = ""
        Me.SliderCompression.RangeValueColor = System.Drawing.Color.WhiteSmoke
        Me.SliderCompression.Size = New System.Drawing.Size(588, 22)
        Me.SliderCompression.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SliderCompression.TabIndex = 4
        Me.SliderCompression.TabStop = False
        Me.SliderCompression.Text = "Compression"
        Me.SliderCompression.TicksPosition = DevComponents.DotNetBar.eTicksPosition.Both
        Me.SliderCompression.TicksVisible = False
        Me.SliderCompression.Value = New DevComponents.DotNetBar.RangeValue(0, 100)
        '
        'lbCompress
        '
        Me.lbCompress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCompress.BackColor = System.Drawing.Color.DimGray
        Me.lbCompress.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbCompress.ForeColor = System.Drawing.Color.White
        Me.lbCompress.Location = New System.Drawing.Point(593, 1)
        Me.lbCompress.Name = "lbCompress"
        Me.lbCompress.Size = New System.Drawing.Size(32, 18)
        Me.lbCompress.TabIndex = 6
        Me.lbCompress.Text = "99%"
        Me.lbCompress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbSize
        '
        Me.lbSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSize.BackColor = System.Drawing.Color.DimGray
        Me.lbSize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbSize.ForeColor = System.Drawing.Color.White
        Me.lbSize.Location = New System.Drawing.Point(626, 1)
        Me.lbSize.Name = "lbSize"
        Me.lbSize.Size = New System.Drawing.Size(70, 18)
        Me.lbSize.TabIndex = 7
        Me.lbSize.Text = "5680x12800"
        Me.lbSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbKB
        '
        Me.lbKB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbKB.BackColor = System.Drawing.Color.DimGray
        Me.lbKB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbKB.ForeColor = System.Drawing.Color.White
        Me.lbKB.Location = New System.Drawing.Point(697, 1)
        Me.lbKB.Name = "lbKB"
        Me.lbKB.Size = New System.Drawing.Size(70, 18)
        Me.lbKB.TabIndex = 8
        Me.lbKB.Text = "183 KB"
        Me.lbKB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageControlSizingEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbKB)
        Me.Controls.Add(Me.lbSize)
        Me.Controls.Add(Me.lbCompress)
        Me.Controls.Add(Me.SliderCompression)
        Me.Name = "ImageControlSizingEditor"
        Me.Size = New System.Drawing.Size(768, 20)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SliderCompression As DevComponents.DotNetBar.Controls.RangeSlider
    Friend WithEvents lbCompress As System.Windows.Forms.Label
    Friend WithEvents lbSize As System.Windows.Forms.Label
    Friend WithEvents lbKB As System.Windows.Forms.Label

End Class
End Namespace
