Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenderSelector
    Inherits RadialMenu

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
        Me.bFemale = New DevComponents.DotNetBar.RadialMenuItem
        Me.bMale = New DevComponents.DotNetBar.RadialMenuItem
        Me.bOther = New DevComponents.DotNetBar.RadialMenuItem
        Me.SuspendLayout()
        '
        'bFemale
        '
        Me.bFemale.Name = "bFemale"
        Me.bFemale.Symbol = Global.Microsoft.VisualBasic.ChrW(61826)
        Me.bFemale.Text = "female"
        '
        'bMale
        '
        Me.bMale.Name = "bMale"
        Me.bMale.Symbol = Global.Microsoft.VisualBasic.ChrW(61827)
        Me.bMale.Text = "male"
        '
        'bOther
        '
        Me.bOther.Name = "bOther"
        Me.bOther.Symbol = Global.Microsoft.VisualBasic.ChrW(61461)
        Me.bOther.Text = "firm"
        '
        'GenderSelector
        '
        Me.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bFemale, Me.bMale, Me.bOther})
        Me.Symbol = Global.Microsoft.VisualBasic.ChrW(61447)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bFemale As DevComponents.DotNetBar.RadialMenuItem
    Friend WithEvents bMale As DevComponents.DotNetBar.RadialMenuItem
    Friend WithEvents bOther As DevComponents.DotNetBar.RadialMenuItem
    
End Class
End Namespace
