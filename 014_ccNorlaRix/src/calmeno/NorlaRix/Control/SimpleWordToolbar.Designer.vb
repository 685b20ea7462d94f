Imports cc.NorlaRix
Namespace Global.cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimpleWordToolbar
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
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.ButtonBar = New TXTextControl.ButtonBar()
		Me.bWordEditor = New DevComponents.DotNetBar.ButtonX()
		Me.lbSep = New DevComponents.DotNetBar.LabelX()
		Me.bCopyPlain = New DevComponents.DotNetBar.ButtonX()
		Me.bPastePlain = New DevComponents.DotNetBar.ButtonX()
		Me.bClear = New DevComponents.DotNetBar.ButtonX()
		Me.bCopyLanguage = New CopyLanguageButton()
		Me.SuspendLayout()
		'
		'ButtonBar
		'
		Me.ButtonBar.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ButtonBar.Name = "ButtonBar"
		Me.ButtonBar.TabIndex = 2
		'
		'bWordEditor
		'
		Me.bWordEditor.Dock = System.Windows.Forms.DockStyle.Left
		Me.bWordEditor.Image = Global.cc.NorlaRix.My.Resources.Resources.TxText_small16
		Me.bWordEditor.Name = "bWordEditor"
		Me.bWordEditor.Size = New System.Drawing.Size(30, 28)
		Me.bWordEditor.TabIndex = 0
		Me.bWordEditor.Visible = False
		'
		'lbSep
		'
		Me.lbSep.BackColor = System.Drawing.SystemColors.ControlDark
		Me.lbSep.Dock = System.Windows.Forms.DockStyle.Left
		Me.lbSep.Name = "lbSep"
		Me.lbSep.Size = New System.Drawing.Size(2, 28)
		Me.lbSep.TabIndex = 1
		'
		'bCopyPlain
		'
		Me.bCopyPlain.Dock = System.Windows.Forms.DockStyle.Right
		Me.bCopyPlain.Image = Global.cc.NorlaRix.My.Resources.Resources.copy24i
		Me.bCopyPlain.Name = "bCopyPlain"
		Me.bCopyPlain.Size = New System.Drawing.Size(30, 28)
		Me.bCopyPlain.TabIndex = 3
		Me.bCopyPlain.Visible = False
		'
		'bPastePlain
		'
		Me.bPastePlain.Dock = System.Windows.Forms.DockStyle.Right
		Me.bPastePlain.Image = Global.cc.NorlaRix.My.Resources.Resources.clipboard_paste24i
		Me.bPastePlain.Name = "bPastePlain"
		Me.bPastePlain.Size = New System.Drawing.Size(30, 28)
		Me.bPastePlain.TabIndex = 4
		Me.bPastePlain.Visible = False
		'
		'bClear
		'
		Me.bClear.Dock = System.Windows.Forms.DockStyle.Right
		Me.bClear.Image = Global.cc.NorlaRix.My.Resources.Resources.Delete24is
		Me.bClear.Name = "bClear"
		Me.bClear.Size = New System.Drawing.Size(30, 28)
		Me.bClear.TabIndex = 5
		Me.bClear.Visible = False
		'
		'bCopyLanguage
		'
		Me.bCopyLanguage.Dock = System.Windows.Forms.DockStyle.Right
		Me.bCopyLanguage.Enabled = False
		Me.bCopyLanguage.Image = Global.cc.NorlaRix.My.Resources.Resources.Translate24is
		Me.bCopyLanguage.Name = "bCopyLanguage"
		Me.bCopyLanguage.Size = New System.Drawing.Size(30, 28)
		Me.bCopyLanguage.TabIndex = 6
		Me.bCopyLanguage.Visible = False
		'
		'SimpleWordToolbar
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.Controls.Add(Me.ButtonBar)
		Me.Controls.Add(Me.lbSep)
		Me.Controls.Add(Me.bWordEditor)
		Me.Controls.Add(Me.bCopyPlain)
		Me.Controls.Add(Me.bPastePlain)
		Me.Controls.Add(Me.bClear)
		Me.Controls.Add(Me.bCopyLanguage)
		Me.Name = "SimpleWordToolbar"
		Me.Size = New System.Drawing.Size(600, 28)
		Me.ResumeLayout(False)

	End Sub

	Public WithEvents bWordEditor As DevComponents.DotNetBar.ButtonX
	Public WithEvents ButtonBar As TXTextControl.ButtonBar
	Friend WithEvents lbSep As DevComponents.DotNetBar.LabelX
	Public WithEvents bPastePlain As DevComponents.DotNetBar.ButtonX
	Public WithEvents bCopyPlain As DevComponents.DotNetBar.ButtonX
	Public WithEvents bCopyLanguage As CopyLanguageButton
	Public WithEvents bClear As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
