Namespace TreeCln
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeClnEditor
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ValuePanel1 As cc.NorlaRix.Control.TreeCln.ValuePanel
    Friend WithEvents CaptionPanel As cc.NorlaRix.Control.TreeCln.CaptionPanel

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeClnEditor))
        Me.ValuePanel1 = New cc.NorlaRix.Control.TreeCln.ValuePanel()
        Me.CaptionPanel = New cc.NorlaRix.Control.TreeCln.CaptionPanel()
        Me.SuspendLayout()
        '
        'ValuePanel1
        '
        Me.ValuePanel1.AutoComleteList = CType(resources.GetObject("ValuePanel1.AutoComleteList"), System.Collections.ArrayList)
        Me.ValuePanel1.BackColor = System.Drawing.SystemColors.Control
        Me.ValuePanel1.CollapsedHeight = 25
        Me.ValuePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValuePanel1.ExpandedHeight = 168
        Me.ValuePanel1.Location = New System.Drawing.Point(98, 0)
        Me.ValuePanel1.MinimumSize = New System.Drawing.Size(320, 2)
        Me.ValuePanel1.MoveButtonsAlignment = cc.NorlaRix.Control.VerticalAlignment.Top
        Me.ValuePanel1.Name = "ValuePanel1"
        Me.ValuePanel1.ReadOnly = False
        Me.ValuePanel1.Size = New System.Drawing.Size(366, 175)
        Me.ValuePanel1.TabIndex = 0
        '
        'CaptionPanel
        '
        Me.CaptionPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.CaptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.CaptionPanel.MinimumSize = New System.Drawing.Size(0, 24)
        Me.CaptionPanel.Name = "CaptionPanel"
        Me.CaptionPanel.Size = New System.Drawing.Size(98, 175)
        Me.CaptionPanel.TabIndex = 1
        '
        'TreeClnEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Controls.Add(Me.ValuePanel1)
        Me.Controls.Add(Me.CaptionPanel)
        Me.Name = "TreeClnEditor"
        Me.Size = New System.Drawing.Size(464, 175)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
