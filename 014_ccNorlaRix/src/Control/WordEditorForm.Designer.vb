Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordEditorForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WordEditorForm))
        Me.lbSep = New DevComponents.DotNetBar.LabelX()
        Me.WordEditor = New NorlaRix.Control.WordEditor()
        Me.SuspendLayout()
        '
        'lbSep
        '
        Me.lbSep.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lbSep.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lbSep.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbSep.Location = New System.Drawing.Point(0, 0)
        Me.lbSep.Name = "lbSep"
        Me.lbSep.Size = New System.Drawing.Size(2, 785)
        Me.lbSep.TabIndex = 1
        '
        'WordEditor
        '
        Me.WordEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WordEditor.IsFileMenu = True
        Me.WordEditor.IsReadOnly = False
        Me.WordEditor.IsRulerBarH = True
        Me.WordEditor.IsRulerBarV = False
        Me.WordEditor.IsShowSaveButton = True
        Me.WordEditor.IsStatusBar = True
        Me.WordEditor.IsTabInsert = True
        Me.WordEditor.IsTabLayout = True
        Me.WordEditor.IsTabPermissions = False
        Me.WordEditor.IsTabProofing = False
        Me.WordEditor.IsTabReporting = False
        Me.WordEditor.IsTabStart = True
        Me.WordEditor.IsTabView = True
        Me.WordEditor.LoadSettings = Nothing
        Me.WordEditor.Location = New System.Drawing.Point(2, 0)
        Me.WordEditor.Name = "WordEditor"
        Me.WordEditor.SaveSettings = Nothing
        Me.WordEditor.Size = New System.Drawing.Size(1014, 785)
        Me.WordEditor.TabIndex = 0
        Me.WordEditor.ViewMode = TXTextControl.ViewMode.PageViewNoMargin
        '
        'WordEditorForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1016, 785)
        Me.Controls.Add(Me.WordEditor)
        Me.Controls.Add(Me.lbSep)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "WordEditorForm"
        Me.Text = "Word Editor"
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents WordEditor As WordEditor
    Friend WithEvents lbSep As DevComponents.DotNetBar.LabelX
End Class
End Namespace
