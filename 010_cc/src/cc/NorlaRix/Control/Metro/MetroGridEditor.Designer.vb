Namespace cc.NorlaRix.Control.Metro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetroGridEditor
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetroGridEditor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.ToolbarContainer = New DevComponents.DotNetBar.ControlContainerItem()
        Me.bUp = New DevComponents.DotNetBar.ButtonItem()
        Me.bBegin = New DevComponents.DotNetBar.ButtonItem()
        Me.bLeft = New DevComponents.DotNetBar.ButtonItem()
        Me.bRight = New DevComponents.DotNetBar.ButtonItem()
        Me.bEnd = New DevComponents.DotNetBar.ButtonItem()
        Me.bEnter = New DevComponents.DotNetBar.ButtonItem()
        Me.bNew = New DevComponents.DotNetBar.ButtonItem()
        Me.bEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.bDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.bClose = New DevComponents.DotNetBar.ButtonItem()
        Me.MetroGrid1 = New cc.NorlaRix.Control.Metro.MetroGrid(Me.components)
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MetroGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        Me.Bar1.CanCustomize = False
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Bar1.IsMaximized = False
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ToolbarContainer, Me.bUp, Me.bBegin, Me.bLeft, Me.bRight, Me.bEnd, Me.bEnter, Me.bNew, Me.bEdit, Me.bDelete, Me.bClose})
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.PaddingLeft = -2
        Me.Bar1.PaddingRight = -3
        Me.Bar1.Size = New System.Drawing.Size(582, 41)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Bar1.TabIndex = 4
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'ToolbarContainer
        '
        Me.ToolbarContainer.AllowItemResize = False
        Me.ToolbarContainer.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ToolbarContainer.Name = "ToolbarContainer"
        Me.ToolbarContainer.Visible = False
        '
        'bUp
        '
        Me.bUp.Image = CType(resources.GetObject("bUp.Image"), System.Drawing.Image)
        Me.bUp.ImagePaddingHorizontal = 16
        Me.bUp.Name = "bUp"
        Me.bUp.Text = "Up"
        '
        'bBegin
        '
        Me.bBegin.BeginGroup = True
        Me.bBegin.Image = Global.My.Resources.Resources.navigate_beginning32i
        Me.bBegin.Name = "bBegin"
        Me.bBegin.Text = "Begin"
        '
        'bLeft
        '
        Me.bLeft.Image = Global.My.Resources.Resources.navigate_left32i
        Me.bLeft.Name = "bLeft"
        Me.bLeft.Text = "Left"
        '
        'bRight
        '
        Me.bRight.Image = Global.My.Resources.Resources.navigate_right32i
        Me.bRight.Name = "bRight"
        Me.bRight.Text = "Right"
        '
        'bEnd
        '
        Me.bEnd.Image = Global.My.Resources.Resources.navigate_end32i
        Me.bEnd.Name = "bEnd"
        Me.bEnd.Text = "End"
        '
        'bEnter
        '
        Me.bEnter.BeginGroup = True
        Me.bEnter.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bEnter.FontBold = True
        Me.bEnter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bEnter.Image = Global.My.Resources.Resources.keyboard_key_enter32i
        Me.bEnter.ImagePaddingHorizontal = 16
        Me.bEnter.Name = "bEnter"
        Me.bEnter.Text = "ENTER"
        '
        'bNew
        '
        Me.bNew.BeginGroup = True
        Me.bNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bNew.FontBold = True
        Me.bNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bNew.Image = Global.My.Resources.Resources.add32si
        Me.bNew.ImagePaddingHorizontal = 24
        Me.bNew.Name = "bNew"
        Me.bNew.Text = "ADD"
        Me.bNew.Visible = False
        '
        'bEdit
        '
        Me.bEdit.Image = Global.My.Resources.Resources.pencil32si
        Me.bEdit.ImagePaddingHorizontal = 24
        Me.bEdit.Name = "bEdit"
        Me.bEdit.Text = "Edit"
        Me.bEdit.Visible = False
        '
        'bDelete
        '
        Me.bDelete.Image = Global.My.Resources.Resources.delete32si
        Me.bDelete.ImagePaddingHorizontal = 24
        Me.bDelete.Name = "bDelete"
        Me.bDelete.Text = "Delete"
        Me.bDelete.Visible = False
        '
        'bClose
        '
        Me.bClose.Image = Global.My.Resources.Resources.close32i
        Me.bClose.ImagePaddingHorizontal = 0
        Me.bClose.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.bClose.Name = "bClose"
        Me.bClose.Text = "Close"
        '
        'MetroGrid1
        '
        Me.MetroGrid1.AlternatingRowColor = System.Drawing.Color.Empty
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.MetroGrid1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.MetroGrid1.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.MetroGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MetroGrid1.DefaultCellStyle = DataGridViewCellStyle2
        Me.MetroGrid1.DefaultFontSize = 11.0!
        Me.MetroGrid1.DefaultRowHeight = 44
        Me.MetroGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetroGrid1.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.MetroGrid1.Location = New System.Drawing.Point(0, 41)
        Me.MetroGrid1.Name = "MetroGrid1"
        Me.MetroGrid1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.MetroGrid1.RowHeadersWidth = 20
        Me.MetroGrid1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.MetroGrid1.RowTemplate.Height = 44
        Me.MetroGrid1.SelectAllSignVisible = False
        Me.MetroGrid1.SelectedDataRow = Nothing
        Me.MetroGrid1.SelectedRowIndex = -1
        Me.MetroGrid1.SelectedRowName = Nothing
        Me.MetroGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MetroGrid1.Size = New System.Drawing.Size(582, 224)
        Me.MetroGrid1.TabIndex = 0
        '
        'MetroGridEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MetroGrid1)
        Me.Controls.Add(Me.Bar1)
        Me.Name = "MetroGridEditor"
        Me.Size = New System.Drawing.Size(582, 265)
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MetroGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MetroGrid1 As cc.NorlaRix.Control.Metro.MetroGrid
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ToolbarContainer As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents bUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bBegin As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bLeft As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bRight As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bEnd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bEnter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bClose As DevComponents.DotNetBar.ButtonItem

End Class
End Namespace
