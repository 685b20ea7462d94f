Namespace cc.NorlaRix.Control.Special
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartitaIvaControl
#Region "Windows Form Designer generated code "
    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'PartitaIvaControl
        '
        Me.AllowedChars = "0123456789"
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Text = "Partita IVA"
        Me.Name = "PartitaIvaControl"
        Me.Size = New System.Drawing.Size(200, 20)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
