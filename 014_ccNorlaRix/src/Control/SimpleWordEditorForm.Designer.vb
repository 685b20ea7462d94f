Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimpleWordEditorForm
    Inherits Form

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
        Me.SimpleWordEditor = New NorlaRix.Control.SimpleWordEditor()
        Me.SuspendLayout()
        '
        'SimpleWordEditor
        '
        Me.SimpleWordEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleWordEditor.IsReadOnly = False
        Me.SimpleWordEditor.IsShowSaveButton = True
        Me.SimpleWordEditor.IsStatusBar = True
        Me.SimpleWordEditor.LoadSettings = Nothing
        Me.SimpleWordEditor.Location = New System.Drawing.Point(0, 0)
        Me.SimpleWordEditor.Name = "SimpleWordEditor"
        Me.SimpleWordEditor.SaveSettings = Nothing
        Me.SimpleWordEditor.Size = New System.Drawing.Size(1016, 785)
        Me.SimpleWordEditor.TabIndex = 0
        '
        'SimpleSimpleWordEditorForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1016, 785)
        Me.Controls.Add(Me.SimpleWordEditor)
        Me.MinimizeBox = False
        Me.Name = "SimpleSimpleWordEditorForm"
        Me.ShowIcon = False
        Me.Text = "Word Editor"
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents SimpleWordEditor As SimpleWordEditor
End Class
End Namespace
