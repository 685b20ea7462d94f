Namespace NorlaRix.Class.Dynamic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DynamicClassesEditor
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
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.FirstColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lbText = New System.Windows.Forms.Label()
        Me.lbClassDescription = New System.Windows.Forms.Label()
        Me.LabelClassText = New System.Windows.Forms.Label()
        Me.lbDescription = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelImage = New System.Windows.Forms.Label()
        Me.bDown = New System.Windows.Forms.Button()
        Me.bUp = New System.Windows.Forms.Button()
        Me.bSettings = New System.Windows.Forms.Button()
        Me.bDelete = New System.Windows.Forms.Button()
        Me.bBrowse = New System.Windows.Forms.Button()
        Me.bSave = New System.Windows.Forms.Button()
        Me.bAdd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FirstColumn, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 69)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowGroups = False
        Me.ListView1.ShowItemToolTips = True
        Me.ListView1.Size = New System.Drawing.Size(680, 277)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 4
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'FirstColumn
        '
        Me.FirstColumn.Text = "Text"
        Me.FirstColumn.Width = 298
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Manufacturer"
        Me.ColumnHeader2.Width = 150
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Description"
        Me.ColumnHeader3.Width = 286
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Path"
        Me.ColumnHeader4.Width = 286
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'lbText
        '
        Me.lbText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbText.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbText.Location = New System.Drawing.Point(0, 0)
        Me.lbText.Name = "lbText"
        Me.lbText.Size = New System.Drawing.Size(680, 24)
        Me.lbText.TabIndex = 3
        Me.lbText.Text = "Dynamic classes"
        Me.lbText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbClassDescription
        '
        Me.lbClassDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbClassDescription.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbClassDescription.Location = New System.Drawing.Point(65, 374)
        Me.lbClassDescription.Name = "lbClassDescription"
        Me.lbClassDescription.Size = New System.Drawing.Size(323, 44)
        Me.lbClassDescription.TabIndex = 6
        Me.lbClassDescription.Text = "Dynamic class description"
        '
        'LabelClassText
        '
        Me.LabelClassText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClassText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelClassText.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelClassText.Location = New System.Drawing.Point(65, 354)
        Me.LabelClassText.Name = "LabelClassText"
        Me.LabelClassText.Size = New System.Drawing.Size(323, 20)
        Me.LabelClassText.TabIndex = 7
        Me.LabelClassText.Text = "Dynamic class"
        Me.LabelClassText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbDescription
        '
        Me.lbDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDescription.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDescription.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbDescription.Location = New System.Drawing.Point(0, 24)
        Me.lbDescription.Name = "lbDescription"
        Me.lbDescription.Size = New System.Drawing.Size(680, 42)
        Me.lbDescription.TabIndex = 18
        Me.lbDescription.Text = "Define your dynamic classes"
        '
        'LabelImage
        '
        Me.LabelImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelImage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelImage.Location = New System.Drawing.Point(0, 349)
        Me.LabelImage.Name = "LabelImage"
        Me.LabelImage.Size = New System.Drawing.Size(59, 69)
        Me.LabelImage.TabIndex = 5
        '
        'bDown
        '
        Me.bDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDown.Enabled = False
        Me.bDown.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDown.Image = Global.cc.My.Resources.Resources.arrow_down24is
        Me.bDown.Location = New System.Drawing.Point(429, 383)
        Me.bDown.Name = "bDown"
        Me.bDown.Size = New System.Drawing.Size(32, 33)
        Me.bDown.TabIndex = 21
        Me.bDown.UseVisualStyleBackColor = True
        '
        'bUp
        '
        Me.bUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bUp.Enabled = False
        Me.bUp.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bUp.Image = Global.cc.My.Resources.Resources.arrow_up24is
        Me.bUp.Location = New System.Drawing.Point(429, 348)
        Me.bUp.Name = "bUp"
        Me.bUp.Size = New System.Drawing.Size(32, 33)
        Me.bUp.TabIndex = 20
        Me.bUp.UseVisualStyleBackColor = True
        '
        'bSettings
        '
        Me.bSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSettings.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSettings.Image = Global.cc.My.Resources.Resources.ComponentSettings24
        Me.bSettings.Location = New System.Drawing.Point(463, 383)
        Me.bSettings.Name = "bSettings"
        Me.bSettings.Size = New System.Drawing.Size(46, 33)
        Me.bSettings.TabIndex = 19
        Me.bSettings.UseVisualStyleBackColor = True
        '
        'bDelete
        '
        Me.bDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDelete.Enabled = False
        Me.bDelete.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDelete.Image = Global.cc.My.Resources.Resources.ComponentDelete24
        Me.bDelete.Location = New System.Drawing.Point(633, 383)
        Me.bDelete.Name = "bDelete"
        Me.bDelete.Size = New System.Drawing.Size(46, 33)
        Me.bDelete.TabIndex = 17
        Me.bDelete.UseVisualStyleBackColor = True
        '
        'bBrowse
        '
        Me.bBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bBrowse.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bBrowse.Image = Global.cc.My.Resources.Resources.ComponentFind24
        Me.bBrowse.Location = New System.Drawing.Point(633, 348)
        Me.bBrowse.Name = "bBrowse"
        Me.bBrowse.Size = New System.Drawing.Size(46, 33)
        Me.bBrowse.TabIndex = 16
        Me.bBrowse.UseVisualStyleBackColor = True
        '
        'bSave
        '
        Me.bSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSave.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSave.Image = Global.cc.My.Resources.Resources.ComponentSave24
        Me.bSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bSave.Location = New System.Drawing.Point(511, 383)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(120, 33)
        Me.bSave.TabIndex = 15
        Me.bSave.Text = "Save"
        Me.bSave.UseVisualStyleBackColor = True
        '
        'bAdd
        '
        Me.bAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAdd.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAdd.Image = Global.cc.My.Resources.Resources.ComponentAdd24
        Me.bAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bAdd.Location = New System.Drawing.Point(463, 348)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(168, 33)
        Me.bAdd.TabIndex = 14
        Me.bAdd.Text = "Add from file "
        Me.bAdd.UseVisualStyleBackColor = True
        '
        'DynamicClassesEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.bDown)
        Me.Controls.Add(Me.bUp)
        Me.Controls.Add(Me.bSettings)
        Me.Controls.Add(Me.lbDescription)
        Me.Controls.Add(Me.bDelete)
        Me.Controls.Add(Me.bBrowse)
        Me.Controls.Add(Me.bSave)
        Me.Controls.Add(Me.bAdd)
        Me.Controls.Add(Me.LabelClassText)
        Me.Controls.Add(Me.lbClassDescription)
        Me.Controls.Add(Me.LabelImage)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.lbText)
        Me.Name = "DynamicClassesEditor"
        Me.Size = New System.Drawing.Size(680, 418)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents FirstColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lbText As System.Windows.Forms.Label
    Friend WithEvents LabelImage As System.Windows.Forms.Label
    Friend WithEvents lbClassDescription As System.Windows.Forms.Label
    Friend WithEvents LabelClassText As System.Windows.Forms.Label
    Friend WithEvents bAdd As System.Windows.Forms.Button
    Friend WithEvents bSave As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents bBrowse As System.Windows.Forms.Button
    Friend WithEvents bDelete As System.Windows.Forms.Button
    Friend WithEvents lbDescription As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents bSettings As System.Windows.Forms.Button
    Friend WithEvents bUp As System.Windows.Forms.Button
    Friend WithEvents bDown As System.Windows.Forms.Button

End Class
End Namespace
