Namespace cc.NorlaRix.Control.Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RtfEditorSettingsForm
    Inherits System.Windows.Forms.Form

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
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.comboFont = New DevComponents.DotNetBar.ComboBoxItem()
        Me.comboFontSize = New DevComponents.DotNetBar.ComboBoxItem()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.ComboItem3 = New DevComponents.Editors.ComboItem()
        Me.ComboItem4 = New DevComponents.Editors.ComboItem()
        Me.ComboItem5 = New DevComponents.Editors.ComboItem()
        Me.ComboItem6 = New DevComponents.Editors.ComboItem()
        Me.ComboItem7 = New DevComponents.Editors.ComboItem()
        Me.ComboItem8 = New DevComponents.Editors.ComboItem()
        Me.ComboItem9 = New DevComponents.Editors.ComboItem()
        Me.ComboItem10 = New DevComponents.Editors.ComboItem()
        Me.ComboItem11 = New DevComponents.Editors.ComboItem()
        Me.ComboItem12 = New DevComponents.Editors.ComboItem()
        Me.ComboItem13 = New DevComponents.Editors.ComboItem()
        Me.ComboItem14 = New DevComponents.Editors.ComboItem()
        Me.ComboItem15 = New DevComponents.Editors.ComboItem()
        Me.ComboItem16 = New DevComponents.Editors.ComboItem()
        Me.ComboItem17 = New DevComponents.Editors.ComboItem()
        Me.ComboItem18 = New DevComponents.Editors.ComboItem()
        Me.ComboItem19 = New DevComponents.Editors.ComboItem()
        Me.lbFont = New System.Windows.Forms.Label()
        Me.rd1 = New System.Windows.Forms.RadioButton()
        Me.rd2 = New System.Windows.Forms.RadioButton()
        Me.rd3 = New System.Windows.Forms.RadioButton()
        Me.bCancel = New System.Windows.Forms.Button()
        Me.bOk = New System.Windows.Forms.Button()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        Me.Bar1.BackColor = System.Drawing.Color.Transparent
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Bar1.IsMaximized = False
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.comboFont, Me.comboFontSize})
        Me.Bar1.Location = New System.Drawing.Point(0, 46)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.PaddingLeft = 21
        Me.Bar1.Size = New System.Drawing.Size(350, 28)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.Bar1.TabIndex = 0
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'comboFont
        '
        Me.comboFont.BeginGroup = True
        Me.comboFont.ComboWidth = 250
        Me.comboFont.DropDownHeight = 600
        Me.comboFont.DropDownWidth = 242
        Me.comboFont.FontCombo = True
        Me.comboFont.ItemHeight = 14
        Me.comboFont.Name = "comboFont"
        '
        'comboFontSize
        '
        Me.comboFontSize.ComboWidth = 48
        Me.comboFontSize.DropDownHeight = 106
        Me.comboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.comboFontSize.ItemHeight = 17
        Me.comboFontSize.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5, Me.ComboItem6, Me.ComboItem7, Me.ComboItem8, Me.ComboItem9, Me.ComboItem10, Me.ComboItem11, Me.ComboItem12, Me.ComboItem13, Me.ComboItem14, Me.ComboItem15, Me.ComboItem16, Me.ComboItem17, Me.ComboItem18, Me.ComboItem19})
        Me.comboFontSize.Name = "comboFontSize"
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "6"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "7"
        '
        'ComboItem3
        '
        Me.ComboItem3.Text = "8"
        '
        'ComboItem4
        '
        Me.ComboItem4.Text = "9"
        '
        'ComboItem5
        '
        Me.ComboItem5.Text = "10"
        '
        'ComboItem6
        '
        Me.ComboItem6.Text = "11"
        '
        'ComboItem7
        '
        Me.ComboItem7.Text = "12"
        '
        'ComboItem8
        '
        Me.ComboItem8.Text = "14"
        '
        'ComboItem9
        '
        Me.ComboItem9.Text = "16"
        '
        'ComboItem10
        '
        Me.ComboItem10.Text = "18"
        '
        'ComboItem11
        '
        Me.ComboItem11.Text = "20"
        '
        'ComboItem12
        '
        Me.ComboItem12.Text = "22"
        '
        'ComboItem13
        '
        Me.ComboItem13.Text = "24"
        '
        'ComboItem14
        '
        Me.ComboItem14.Text = "26"
        '
        'ComboItem15
        '
        Me.ComboItem15.Text = "28"
        '
        'ComboItem16
        '
        Me.ComboItem16.Text = "32"
        '
        'ComboItem17
        '
        Me.ComboItem17.Text = "36"
        '
        'ComboItem18
        '
        Me.ComboItem18.Text = "48"
        '
        'ComboItem19
        '
        Me.ComboItem19.Text = "72"
        '
        'lbFont
        '
        Me.lbFont.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFont.Location = New System.Drawing.Point(0, 0)
        Me.lbFont.Name = "lbFont"
        Me.lbFont.Padding = New System.Windows.Forms.Padding(20, 0, 0, 4)
        Me.lbFont.Size = New System.Drawing.Size(350, 46)
        Me.lbFont.TabIndex = 1
        Me.lbFont.Text = "Select font:"
        Me.lbFont.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'rd1
        '
        Me.rd1.Location = New System.Drawing.Point(25, 99)
        Me.rd1.Name = "rd1"
        Me.rd1.Size = New System.Drawing.Size(313, 17)
        Me.rd1.TabIndex = 10000
        Me.rd1.TabStop = True
        Me.rd1.Text = "Hand"
        Me.rd1.UseVisualStyleBackColor = True
        '
        'rd2
        '
        Me.rd2.Location = New System.Drawing.Point(25, 122)
        Me.rd2.Name = "rd2"
        Me.rd2.Size = New System.Drawing.Size(313, 17)
        Me.rd2.TabIndex = 10001
        Me.rd2.TabStop = True
        Me.rd2.Text = "Init"
        Me.rd2.UseVisualStyleBackColor = True
        '
        'rd3
        '
        Me.rd3.Location = New System.Drawing.Point(25, 145)
        Me.rd3.Name = "rd3"
        Me.rd3.Size = New System.Drawing.Size(313, 17)
        Me.rd3.TabIndex = 10002
        Me.rd3.TabStop = True
        Me.rd3.Text = "Fixed"
        Me.rd3.UseVisualStyleBackColor = True
        '
        'bCancel
        '
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Location = New System.Drawing.Point(182, 216)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(75, 23)
        Me.bCancel.TabIndex = 10003
        Me.bCancel.Text = "Cancel"
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'bOk
        '
        Me.bOk.Location = New System.Drawing.Point(263, 216)
        Me.bOk.Name = "bOk"
        Me.bOk.Size = New System.Drawing.Size(75, 23)
        Me.bOk.TabIndex = 10004
        Me.bOk.Text = "OK"
        Me.bOk.UseVisualStyleBackColor = True
        '
        'RtfEditorSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(350, 251)
        Me.Controls.Add(Me.bOk)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.rd3)
        Me.Controls.Add(Me.rd2)
        Me.Controls.Add(Me.rd1)
        Me.Controls.Add(Me.Bar1)
        Me.Controls.Add(Me.lbFont)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RtfEditorSettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select font:"
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents comboFont As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents comboFontSize As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem8 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem9 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem10 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem11 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem12 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem13 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem14 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem15 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem16 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem17 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem18 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem19 As DevComponents.Editors.ComboItem
    Friend WithEvents lbFont As System.Windows.Forms.Label
    Friend WithEvents rd1 As System.Windows.Forms.RadioButton
    Friend WithEvents rd2 As System.Windows.Forms.RadioButton
    Friend WithEvents rd3 As System.Windows.Forms.RadioButton
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents bOk As System.Windows.Forms.Button
End Class
End Namespace
