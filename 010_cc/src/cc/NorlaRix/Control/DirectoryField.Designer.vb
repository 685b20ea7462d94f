Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DirectoryField
  Inherits NorlaRix.Control.TextField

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
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DirectoryField))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.SuspendLayout()
    '
    'DirectoryField
    '
    Me.BackgroundStyle.Class = ""
    Me.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.ButtonDropDown.Visible = False
    Me.ButtonCustom.Checked = True
    Me.ButtonCustom.DisplayPosition = 1
    Me.ButtonCustom.Enabled = False
    Me.ButtonCustom.Image = CType(resources.GetObject("DirectoryField.ButtonCustom.Image"), System.Drawing.Image)
    Me.ButtonCustom.Visible = True
    Me.ButtonCustom2.Image = CType(resources.GetObject("DirectoryField.ButtonCustom2.Image"), System.Drawing.Image)
    Me.ButtonCustom2.Visible = True
    Me.Size = New System.Drawing.Size(456, 20)
    Me.ResumeLayout(False)

  End Sub
  Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
End Namespace
