<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DirSelectionBox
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DirSelectionBox))
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.lbSelect = New System.Windows.Forms.Label
        Me.lbOpen = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(408, 20)
        Me.TextBox1.TabIndex = 5
        '
        'lbSelect
        '
        Me.lbSelect.BackColor = System.Drawing.Color.Transparent
        Me.lbSelect.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbSelect.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbSelect.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.Folder24
        Me.lbSelect.Location = New System.Drawing.Point(408, 0)
        Me.lbSelect.Name = "lbSelect"
        Me.lbSelect.Size = New System.Drawing.Size(28, 20)
        Me.lbSelect.TabIndex = 6
        '
        'lbOpen
        '
        Me.lbOpen.BackColor = System.Drawing.Color.Transparent
        Me.lbOpen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbOpen.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbOpen.Enabled = False
        Me.lbOpen.Image = CType(resources.GetObject("lbOpen.Image"), System.Drawing.Image)
        Me.lbOpen.Location = New System.Drawing.Point(436, 0)
        Me.lbOpen.Name = "lbOpen"
        Me.lbOpen.Size = New System.Drawing.Size(20, 20)
        Me.lbOpen.TabIndex = 7
        Me.lbOpen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbOpen.Visible = False
        '
        'DirSelectionBox
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.lbSelect)
        Me.Controls.Add(Me.lbOpen)
        Me.Name = "DirSelectionBox"
        Me.Size = New System.Drawing.Size(456, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbSelect As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lbOpen As System.Windows.Forms.Label
    Public WithEvents ToolTip As System.Windows.Forms.ToolTip

End Class
