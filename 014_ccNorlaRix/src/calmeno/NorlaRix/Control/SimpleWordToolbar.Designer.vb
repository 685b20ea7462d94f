Imports cc.NorlaRix
Namespace Global.calmeno.NorlaRix.Control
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

	Public WithEvents bWordEditor As DevComponents.DotNetBar.ButtonX
	Public WithEvents ButtonBar As TXTextControl.ButtonBar
	Friend WithEvents lbSep As DevComponents.DotNetBar.LabelX
	Public WithEvents bPastePlain As DevComponents.DotNetBar.ButtonX
	Public WithEvents bCopyPlain As DevComponents.DotNetBar.ButtonX
	Public WithEvents bCopyLanguage As CopyLanguageButton
	Public WithEvents bClear As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
