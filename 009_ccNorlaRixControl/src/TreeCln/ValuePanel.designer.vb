Namespace TreeCln
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValuePanel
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
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ListBox1 = New cc.NorlaRix.Control.Standard.ListBox()
        Me.TextBox1 = New cc.NorlaRix.Control.Standard.TextBox()
        Me.ButtonDelete = New cc.NorlaRix.Control.Standard.Button()
        Me.ButtonDown = New cc.NorlaRix.Control.Standard.Button()
        Me.ButtonSave = New cc.NorlaRix.Control.Standard.Button()
        Me.ButtonNew = New cc.NorlaRix.Control.Standard.Button()
        Me.ButtonUp = New cc.NorlaRix.Control.Standard.Button()
        Me.ButtonCopy = New cc.NorlaRix.Control.Standard.Button()
        Me.ButtonPaste = New cc.NorlaRix.Control.Standard.Button()
        Me.SuspendLayout()
        '
        'ContextMenu
        '
        Me.ContextMenu.Name = "ContextMenu"
        Me.ContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListBox1.CausesValidation = False
        Me.ListBox1.ContextMenuStrip = Me.ContextMenu
        Me.ListBox1.DeleteButton = Me.ButtonDelete
        Me.ListBox1.DownButton = Me.ButtonDown
        Me.ListBox1.EditTextBox = Me.TextBox1
        Me.ListBox1.EndEditButton = Me.ButtonSave
        Me.ListBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HasNewEntryItem = True
        Me.ListBox1.ItemHeight = 15
        Me.ListBox1.Location = New System.Drawing.Point(2, 24)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.NewButton = Me.ButtonNew
        Me.ListBox1.NewEntryText = ""
        Me.ListBox1.Size = New System.Drawing.Size(238, 199)
        Me.ListBox1.TabIndex = 1
        Me.ListBox1.UpButton = Me.ButtonUp
        Me.ListBox1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TextBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.FocusBackColor = System.Drawing.Color.Empty
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(2, 2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(238, 21)
        Me.TextBox1.TabIndex = 0
        '
        'ButtonDelete
        '
        Me.ButtonDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDelete.Enabled = False
        Me.ButtonDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonDelete.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.delete16
        Me.ButtonDelete.Location = New System.Drawing.Point(242, 24)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(22, 20)
        Me.ButtonDelete.TabIndex = 4
        Me.ButtonDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonDelete.UseVisualStyleBackColor = True
        Me.ButtonDelete.Visible = False
        '
        'ButtonDown
        '
        Me.ButtonDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDown.Enabled = False
        Me.ButtonDown.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonDown.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.Down16
        Me.ButtonDown.Location = New System.Drawing.Point(242, 68)
        Me.ButtonDown.Name = "ButtonDown"
        Me.ButtonDown.Size = New System.Drawing.Size(22, 20)
        Me.ButtonDown.TabIndex = 7
        Me.ButtonDown.UseVisualStyleBackColor = True
        Me.ButtonDown.Visible = False
        '
        'ButtonSave
        '
        Me.ButtonSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSave.Enabled = False
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonSave.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.Ok16
        Me.ButtonSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonSave.Location = New System.Drawing.Point(266, 2)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(90, 20)
        Me.ButtonSave.TabIndex = 3
        Me.ButtonSave.Text = "Speichern"
        Me.ButtonSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonSave.UseVisualStyleBackColor = True
        Me.ButtonSave.Visible = False
        '
        'ButtonNew
        '
        Me.ButtonNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonNew.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonNew.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.New16
        Me.ButtonNew.Location = New System.Drawing.Point(242, 2)
        Me.ButtonNew.Name = "ButtonNew"
        Me.ButtonNew.Size = New System.Drawing.Size(22, 20)
        Me.ButtonNew.TabIndex = 2
        Me.ButtonNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonNew.UseVisualStyleBackColor = True
        Me.ButtonNew.Visible = False
        '
        'ButtonUp
        '
        Me.ButtonUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonUp.Enabled = False
        Me.ButtonUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonUp.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.Up16
        Me.ButtonUp.Location = New System.Drawing.Point(242, 46)
        Me.ButtonUp.Name = "ButtonUp"
        Me.ButtonUp.Size = New System.Drawing.Size(22, 20)
        Me.ButtonUp.TabIndex = 6
        Me.ButtonUp.UseVisualStyleBackColor = True
        Me.ButtonUp.Visible = False
        '
        'ButtonCopy
        '
        Me.ButtonCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCopy.Enabled = False
        Me.ButtonCopy.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonCopy.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.ElemCopy16
        Me.ButtonCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonCopy.Location = New System.Drawing.Point(266, 24)
        Me.ButtonCopy.Name = "ButtonCopy"
        Me.ButtonCopy.Size = New System.Drawing.Size(90, 20)
        Me.ButtonCopy.TabIndex = 5
        Me.ButtonCopy.Text = "Kopieren"
        Me.ButtonCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonCopy.UseVisualStyleBackColor = True
        Me.ButtonCopy.Visible = False
        '
        'ButtonPaste
        '
        Me.ButtonPaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPaste.Enabled = False
        Me.ButtonPaste.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonPaste.Image = Global.cc.NorlaRix.Control.My.Resources.Resources.ElemPaste16
        Me.ButtonPaste.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonPaste.Location = New System.Drawing.Point(266, 46)
        Me.ButtonPaste.Name = "ButtonPaste"
        Me.ButtonPaste.Size = New System.Drawing.Size(90, 20)
        Me.ButtonPaste.TabIndex = 8
        Me.ButtonPaste.Text = "Einfügen"
        Me.ButtonPaste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPaste.UseVisualStyleBackColor = True
        Me.ButtonPaste.Visible = False
        '
        'ValuePanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ContextMenuStrip = Me.ContextMenu
        Me.Controls.Add(Me.ButtonPaste)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ButtonNew)
        Me.Controls.Add(Me.ButtonCopy)
        Me.Controls.Add(Me.ButtonUp)
        Me.Controls.Add(Me.ButtonDelete)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonDown)
        Me.Name = "ValuePanel"
        Me.Size = New System.Drawing.Size(358, 225)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListBox1 As cc.NorlaRix.Control.Standard.ListBox
    Friend WithEvents ButtonNew As cc.NorlaRix.Control.Standard.Button
    Friend WithEvents ButtonDelete As cc.NorlaRix.Control.Standard.Button
    Friend WithEvents ButtonSave As cc.NorlaRix.Control.Standard.Button
    Friend WithEvents TextBox1 As cc.NorlaRix.Control.Standard.TextBox
    Friend WithEvents ButtonUp As cc.NorlaRix.Control.Standard.Button
    Friend WithEvents ButtonDown As cc.NorlaRix.Control.Standard.Button
    Friend WithEvents ButtonCopy As cc.NorlaRix.Control.Standard.Button
    Friend WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ButtonPaste As cc.NorlaRix.Control.Standard.Button

End Class
End Namespace
