Namespace Bars
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemsBar
    Inherits System.Windows.Forms.ToolStrip

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.bNew = New System.Windows.Forms.ToolStripButton()
        Me.bEdit = New System.Windows.Forms.ToolStripButton()
        Me.bDel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.bCopy = New System.Windows.Forms.ToolStripButton()
        Me.bPaste = New System.Windows.Forms.ToolStripButton()
        '
        'bNew
        '
        Me.bNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bNew.Name = "bNew"
        Me.bNew.Size = New System.Drawing.Size(23, 22)
        Me.bNew.Text = "New"
        '
        'bEdit
        '
        Me.bEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bEdit.Enabled = False
        Me.bEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bEdit.Name = "bEdit"
        Me.bEdit.Size = New System.Drawing.Size(23, 22)
        Me.bEdit.Text = "Edit"
        '
        'bDel
        '
        Me.bDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bDel.Enabled = False
        Me.bDel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bDel.Name = "bDel"
        Me.bDel.Size = New System.Drawing.Size(23, 22)
        Me.bDel.Text = "Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'bCopy
        '
        Me.bCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bCopy.Enabled = False
        Me.bCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bCopy.Name = "bCopy"
        Me.bCopy.Size = New System.Drawing.Size(23, 22)
        Me.bCopy.Text = "Copy"
        '
        'bPaste
        '
        Me.bPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bPaste.Enabled = False
        Me.bPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bPaste.Name = "bPaste"
        Me.bPaste.Size = New System.Drawing.Size(23, 22)
        Me.bPaste.Text = "Paste"
        '
        'ItemsBar
        '
        Me.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bNew, Me.bEdit, Me.bDel, Me.ToolStripSeparator1, Me.bCopy, Me.bPaste})
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Text = "ItemsBar"
        Me.Name = "ItemsBar1"
        Me.Size = New System.Drawing.Size(167, 25)
        Me.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents bEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents bDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents bPaste As System.Windows.Forms.ToolStripButton

End Class
End Namespace
