Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfoHolderControl
    Inherits DevComponents.DotNetBar.ButtonX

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
        Me.SuspendLayout()
        '
        'InfoHolderControl
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.ColorTable = DevComponents.DotNetBar.eButtonColor.Magenta
        Me.Cursor = System.Windows.Forms.Cursors.Help
        Me.HoverImage = Global.My.Resources.Resources.information16is
        Me.Image = Global.My.Resources.Resources.information16i
        Me.Size = New System.Drawing.Size(20, 20)
        Me.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TabStop = False
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
