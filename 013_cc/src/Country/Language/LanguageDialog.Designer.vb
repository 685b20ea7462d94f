Namespace Country.Language
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LanguageDialog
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
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
    Me.OK_Button = New System.Windows.Forms.Button
    Me.Cancel_Button = New System.Windows.Forms.Button
    Me.RadioButton1 = New System.Windows.Forms.RadioButton
    Me.RadioButton2 = New System.Windows.Forms.RadioButton
    Me.RadioButton3 = New System.Windows.Forms.RadioButton
    Me.LabelWindows = New System.Windows.Forms.Label
    Me.LabelISO = New System.Windows.Forms.Label
    Me.TableLayoutPanel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(152, 112)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 1
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
    Me.TableLayoutPanel1.TabIndex = 0
    '
    'OK_Button
    '
    Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.OK_Button.Location = New System.Drawing.Point(3, 3)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(67, 23)
    Me.OK_Button.TabIndex = 0
    Me.OK_Button.Text = "OK"
    '
    'Cancel_Button
    '
    Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
    Me.Cancel_Button.Name = "Cancel_Button"
    Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
    Me.Cancel_Button.TabIndex = 1
    Me.Cancel_Button.Text = "Cancel"
    '
    'RadioButton1
    '
    Me.RadioButton1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.RadioButton1.Checked = True
    Me.RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.RadioButton1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.RadioButton1.Image = Global.cc.My.Resources.Resources.German24
    Me.RadioButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.RadioButton1.Location = New System.Drawing.Point(23, 21)
    Me.RadioButton1.Name = "RadioButton1"
    Me.RadioButton1.Size = New System.Drawing.Size(132, 24)
    Me.RadioButton1.TabIndex = 1
    Me.RadioButton1.TabStop = True
    Me.RadioButton1.Text = "Deutsch"
    Me.RadioButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
    Me.RadioButton1.UseVisualStyleBackColor = True
    '
    'RadioButton2
    '
    Me.RadioButton2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.RadioButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.RadioButton2.Image = Global.cc.My.Resources.Resources.Italian24
    Me.RadioButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.RadioButton2.Location = New System.Drawing.Point(23, 51)
    Me.RadioButton2.Name = "RadioButton2"
    Me.RadioButton2.Size = New System.Drawing.Size(132, 24)
    Me.RadioButton2.TabIndex = 2
    Me.RadioButton2.Text = "Italiano"
    Me.RadioButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
    Me.RadioButton2.UseVisualStyleBackColor = True
    '
    'RadioButton3
    '
    Me.RadioButton3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.RadioButton3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.RadioButton3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.RadioButton3.Image = Global.cc.My.Resources.Resources.English24
    Me.RadioButton3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.RadioButton3.Location = New System.Drawing.Point(23, 81)
    Me.RadioButton3.Name = "RadioButton3"
    Me.RadioButton3.Size = New System.Drawing.Size(132, 24)
    Me.RadioButton3.TabIndex = 3
    Me.RadioButton3.Text = "English"
    Me.RadioButton3.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
    Me.RadioButton3.UseVisualStyleBackColor = True
    '
    'LabelWindows
    '
    Me.LabelWindows.AutoSize = True
    Me.LabelWindows.Location = New System.Drawing.Point(152, 27)
    Me.LabelWindows.Name = "LabelWindows"
    Me.LabelWindows.Size = New System.Drawing.Size(51, 13)
    Me.LabelWindows.TabIndex = 4
    Me.LabelWindows.Text = "Windows"
    '
    'LabelISO
    '
    Me.LabelISO.AutoSize = True
    Me.LabelISO.Location = New System.Drawing.Point(152, 48)
    Me.LabelISO.Name = "LabelISO"
    Me.LabelISO.Size = New System.Drawing.Size(22, 13)
    Me.LabelISO.TabIndex = 5
    Me.LabelISO.Text = "DE"
    Me.LabelISO.Visible = False
    '
    'LanguageDialog
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BackColor = System.Drawing.SystemColors.Window
    Me.CancelButton = Me.Cancel_Button
    Me.ClientSize = New System.Drawing.Size(310, 153)
    Me.Controls.Add(Me.LabelISO)
    Me.Controls.Add(Me.LabelWindows)
    Me.Controls.Add(Me.RadioButton3)
    Me.Controls.Add(Me.RadioButton2)
    Me.Controls.Add(Me.RadioButton1)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "LanguageDialog"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "LanguageDialog"
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents OK_Button As System.Windows.Forms.Button
  Friend WithEvents Cancel_Button As System.Windows.Forms.Button
  Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
  Friend WithEvents LabelWindows As System.Windows.Forms.Label
  Friend WithEvents LabelISO As System.Windows.Forms.Label

End Class
End Namespace
