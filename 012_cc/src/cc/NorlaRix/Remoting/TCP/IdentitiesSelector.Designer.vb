Namespace cc.NorlaRix.Remoting.TCP

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IdentitiesSelector
  Inherits System.Windows.Forms.UserControl

  'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Me.ListView1 = New System.Windows.Forms.ListView
    Me.cText = New System.Windows.Forms.ColumnHeader
    Me.cComputer = New System.Windows.Forms.ColumnHeader
    Me.cLoginTime = New System.Windows.Forms.ColumnHeader
    Me.cSince = New System.Windows.Forms.ColumnHeader
    Me.SuspendLayout()
    '
    'ListView1
    '
    Me.ListView1.CheckBoxes = True
    Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cText, Me.cComputer, Me.cLoginTime, Me.cSince})
    Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ListView1.FullRowSelect = True
    Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.ListView1.Location = New System.Drawing.Point(0, 0)
    Me.ListView1.Name = "ListView1"
    Me.ListView1.ShowGroups = False
    Me.ListView1.Size = New System.Drawing.Size(541, 338)
    Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
    Me.ListView1.TabIndex = 1
    Me.ListView1.UseCompatibleStateImageBehavior = False
    Me.ListView1.View = System.Windows.Forms.View.Details
    '
    'cText
    '
    Me.cText.Text = "User"
    Me.cText.Width = 111
    '
    'cComputer
    '
    Me.cComputer.Text = "Computer"
    Me.cComputer.Width = 90
    '
    'cLoginTime
    '
    Me.cLoginTime.Text = "Login time"
    Me.cLoginTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.cLoginTime.Width = 90
    '
    'cSince
    '
    Me.cSince.Text = "Since"
    Me.cSince.Width = 68
    '
    'IdentitiesSelector
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.Controls.Add(Me.ListView1)
    Me.Name = "IdentitiesSelector"
    Me.Size = New System.Drawing.Size(541, 338)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ListView1 As System.Windows.Forms.ListView
  Friend WithEvents cText As System.Windows.Forms.ColumnHeader
  Friend WithEvents cComputer As System.Windows.Forms.ColumnHeader
  Friend WithEvents cLoginTime As System.Windows.Forms.ColumnHeader
  Friend WithEvents cSince As System.Windows.Forms.ColumnHeader

End Class

End Namespace
