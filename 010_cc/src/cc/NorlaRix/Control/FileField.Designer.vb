Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileField
    Inherits cc.NorlaRix.Control.TextField

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileField))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'TextField
        '
        Me.BackgroundStyle.Class = ""
        Me.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ButtonDropDown.Visible = False
        Me.ButtonCustom.Checked = True
        Me.ButtonCustom.DisplayPosition = 1
        Me.ButtonCustom.Enabled = False
        Me.ButtonCustom.Image = CType(resources.GetObject("FileField.ButtonCustom.Image"), System.Drawing.Image)
        Me.ButtonCustom.Visible = False
        Me.ButtonCustom2.Image = CType(resources.GetObject("FileField.ButtonCustom2.Image"), System.Drawing.Image)
        Me.ButtonCustom2.Visible = True
        Me.Size = New System.Drawing.Size(456, 20)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
End Namespace
