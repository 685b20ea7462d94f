Namespace NorlaRix.Class.Dynamic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DynamicClassesForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
   Private Sub InitializeComponent()
        Me.DynamicClassesEditor1 = New DynamicClassesEditor
        Me.SuspendLayout()
        '
        'DynamicClassesEditor1
        '
        Me.DynamicClassesEditor1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DynamicClassesEditor1.Location = New System.Drawing.Point(4, 5)
        Me.DynamicClassesEditor1.Name = "DynamicClassesEditor1"
        Me.DynamicClassesEditor1.Size = New System.Drawing.Size(628, 399)
        Me.DynamicClassesEditor1.TabIndex = 1
        '
        'DynamicClassesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(644, 436)
        Me.Controls.Add(Me.DynamicClassesEditor1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DynamicClassesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dynamic Classes"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DynamicClassesEditor1 As cc.NorlaRix.Class.Dynamic.DynamicClassesEditor
End Class
End Namespace
