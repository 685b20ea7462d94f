Namespace TreeCln
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeClnsEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeClnsEditor))
        Me.Splitter1 = New cc.NorlaRix.Control.Standard.Splitter()
        Me.TreeClnEditor1 = New TreeClnEditor()
        Me.SuspendLayout()
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.LayoutName = "Splitter1Layout"
        Me.Splitter1.Location = New System.Drawing.Point(0, 196)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.PaddingColor = System.Drawing.SystemColors.Control
        Me.Splitter1.PaddingLeft = 0
        Me.Splitter1.PaddingRight = 0
        Me.Splitter1.Size = New System.Drawing.Size(464, 2)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'TreeClnEditor1
        '
        Me.TreeClnEditor1.AutoComleteList = CType(resources.GetObject("TreeClnEditor1.AutoComleteList"), System.Collections.ArrayList)
        Me.TreeClnEditor1.AutoScroll = True
        Me.TreeClnEditor1.ItemCaption = "Name"
        Me.TreeClnEditor1.CaptionPanelWidth = 98
        Me.TreeClnEditor1.CollapsedHeight = 24
        Me.TreeClnEditor1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TreeClnEditor1.ExpandedHeight = 168
        Me.TreeClnEditor1.Location = New System.Drawing.Point(0, 0)
        Me.TreeClnEditor1.MinimumSize = New System.Drawing.Size(404, 196)
        Me.TreeClnEditor1.MoveButtonsAlignment = cc.NorlaRix.Control.VerticalAlignment.Top
        Me.TreeClnEditor1.Name = "TreeClnEditor1"
        Me.TreeClnEditor1.ReadOnly = False
        Me.TreeClnEditor1.Size = New System.Drawing.Size(464, 196)
        Me.TreeClnEditor1.TabIndex = 1
        '
        'TreeClnsEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeClnEditor1)
        Me.MinimumSize = New System.Drawing.Size(404, 196)
        Me.Name = "TreeClnsEditor"
        Me.Size = New System.Drawing.Size(464, 230)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeClnEditor1 As TreeClnEditor
    Friend WithEvents Splitter1 As cc.NorlaRix.Control.Standard.Splitter

End Class
End Namespace
