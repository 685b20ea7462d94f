Namespace World
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LanguageEditor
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelWindows = New System.Windows.Forms.Label()
        Me.rdEN = New System.Windows.Forms.RadioButton()
        Me.rdIT = New System.Windows.Forms.RadioButton()
        Me.rdDE = New System.Windows.Forms.RadioButton()
        Me.chOwnDictionary = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'LabelWindows
        '
        Me.LabelWindows.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelWindows.Location = New System.Drawing.Point(129, 6)
        Me.LabelWindows.Name = "LabelWindows"
        Me.LabelWindows.Size = New System.Drawing.Size(196, 48)
        Me.LabelWindows.TabIndex = 10
        Me.LabelWindows.Text = "Windows"
        '
        'rdEN
        '
        Me.rdEN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rdEN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rdEN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdEN.Image = Global.cc.My.Resources.Resources.English24
        Me.rdEN.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rdEN.Location = New System.Drawing.Point(0, 60)
        Me.rdEN.Name = "rdEN"
        Me.rdEN.Size = New System.Drawing.Size(132, 24)
        Me.rdEN.TabIndex = 9
        Me.rdEN.Text = "English"
        Me.rdEN.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.rdEN.UseVisualStyleBackColor = True
        '
        'rdIT
        '
        Me.rdIT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rdIT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rdIT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdIT.Image = Global.cc.My.Resources.Resources.Italian24
        Me.rdIT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rdIT.Location = New System.Drawing.Point(0, 30)
        Me.rdIT.Name = "rdIT"
        Me.rdIT.Size = New System.Drawing.Size(132, 24)
        Me.rdIT.TabIndex = 8
        Me.rdIT.Text = "Italiano"
        Me.rdIT.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.rdIT.UseVisualStyleBackColor = True
        '
        'rdDE
        '
        Me.rdDE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rdDE.Checked = True
        Me.rdDE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rdDE.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdDE.Image = Global.cc.My.Resources.Resources.German24
        Me.rdDE.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rdDE.Location = New System.Drawing.Point(0, 0)
        Me.rdDE.Name = "rdDE"
        Me.rdDE.Size = New System.Drawing.Size(132, 24)
        Me.rdDE.TabIndex = 7
        Me.rdDE.TabStop = True
        Me.rdDE.Text = "Deutsch"
        Me.rdDE.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.rdDE.UseVisualStyleBackColor = True
        '
        'chOwnDictionary
        '
        Me.chOwnDictionary.BackColor = System.Drawing.Color.Transparent
        Me.chOwnDictionary.Location = New System.Drawing.Point(0, 85)
        Me.chOwnDictionary.Name = "chOwnDictionary"
        Me.chOwnDictionary.Size = New System.Drawing.Size(130, 48)
        Me.chOwnDictionary.TabIndex = 11
        Me.chOwnDictionary.Text = "Use own dictionary"
        Me.chOwnDictionary.UseVisualStyleBackColor = False
        Me.chOwnDictionary.Visible = False
        '
        'LanguageEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.chOwnDictionary)
        Me.Controls.Add(Me.LabelWindows)
        Me.Controls.Add(Me.rdEN)
        Me.Controls.Add(Me.rdIT)
        Me.Controls.Add(Me.rdDE)
        Me.Name = "LanguageEditor"
        Me.Size = New System.Drawing.Size(339, 141)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LabelWindows As System.Windows.Forms.Label
    Public WithEvents rdEN As System.Windows.Forms.RadioButton
    Public WithEvents rdIT As System.Windows.Forms.RadioButton
    Public WithEvents rdDE As System.Windows.Forms.RadioButton
    Public WithEvents chOwnDictionary As System.Windows.Forms.CheckBox
End Class
End Namespace
