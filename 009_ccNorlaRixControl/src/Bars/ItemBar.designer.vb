Namespace Bars

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemBar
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
        '
        'bOk
        '
        Me.bOk = New System.Windows.Forms.ToolStripButton()
        Me.bOk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bOk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bOk.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.bOk.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.bOk.Name = "bOk"
        Me.bOk.Enabled = False
        Me.bOk.Size = New System.Drawing.Size(23, 22)
        Me.bOk.Text = "Ok"
        Me.Dock = System.Windows.Forms.DockStyle.Right
        Me.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bOk})
        Me.Location = New System.Drawing.Point(0, 0)
        Me.ShowText = False
        Me.Text = "ItemBar"
        Me.Name = "ItemBar1"
        Me.Size = New System.Drawing.Size(167, 25)
        Me.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bOk As ToolStripButton
End Class
End Namespace
