Namespace cc.NorlaRix.Control.Metro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetroTreeItemsEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl Überschreibungen bereinigen die Komponentenliste.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetroTreeItemsEditor))
        Me.ItemPanel1 = New DevComponents.DotNetBar.ItemPanel()
        Me.ItemsContainer = New cc.NorlaRix.Control.Metro.MetroTreeItemsContainer(Me.components)
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.NavigatorContainer1 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.bUp = New DevComponents.DotNetBar.ButtonItem()
        Me.bBegin = New DevComponents.DotNetBar.ButtonItem()
        Me.bLeft = New DevComponents.DotNetBar.ButtonItem()
        Me.bRight = New DevComponents.DotNetBar.ButtonItem()
        Me.bEnd = New DevComponents.DotNetBar.ButtonItem()
        Me.bEnter = New DevComponents.DotNetBar.ButtonItem()
        Me.bNew = New DevComponents.DotNetBar.ButtonItem()
        Me.bNewSubItem = New DevComponents.DotNetBar.ButtonItem()
        Me.bEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.bChoose = New DevComponents.DotNetBar.ButtonItem()
        Me.bDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.bClose = New DevComponents.DotNetBar.ButtonItem()
        Me.PathNavigator1 = New cc.NorlaRix.Control.Metro.MetroPathNavigator()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ItemPanel1
        '
        Me.ItemPanel1.AutoScroll = True
        '
        '
        '
        Me.ItemPanel1.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel1.ContainerControlProcessDialogKey = True
        Me.ItemPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemPanel1.DragDropSupport = True
        Me.ItemPanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemsContainer})
        Me.ItemPanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel1.Location = New System.Drawing.Point(0, 41)
        Me.ItemPanel1.Name = "ItemPanel1"
        Me.ItemPanel1.Size = New System.Drawing.Size(924, 442)
        Me.ItemPanel1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ItemPanel1.TabIndex = 1
        Me.ItemPanel1.Text = "ItemPanel"
        '
        'ItemsContainer
        '
        Me.ItemsContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemsContainer.DefaultTileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        Me.ItemsContainer.ImageSize = cc.NorlaRix.Build.ImageSizes.x16
        Me.ItemsContainer.IsAlternateColors = False
        Me.ItemsContainer.IsMultiLevel = False
        Me.ItemsContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemsContainer.MultiLine = True
        Me.ItemsContainer.Name = "ItemsContainer"
        Me.ItemsContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemsContainer.TitleText = "Hallo"
        Me.ItemsContainer.TitleVisible = False
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        Me.Bar1.CanCustomize = False
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Bar1.IsMaximized = False
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.NavigatorContainer1, Me.bUp, Me.bBegin, Me.bLeft, Me.bRight, Me.bEnd, Me.bEnter, Me.bNew, Me.bNewSubItem, Me.bEdit, Me.bChoose, Me.bDelete, Me.bClose})
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.PaddingLeft = -2
        Me.Bar1.PaddingRight = -3
        Me.Bar1.Size = New System.Drawing.Size(924, 41)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar1.TabIndex = 3
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'NavigatorContainer1
        '
        Me.NavigatorContainer1.AllowItemResize = False
        Me.NavigatorContainer1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.NavigatorContainer1.Name = "NavigatorContainer1"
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
        'bNewSubItem
        '
        Me.bNewSubItem.BeginGroup = True
        Me.bNewSubItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.bNewSubItem.FontBold = True
        Me.bNewSubItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bNewSubItem.Image = Global.My.Resources.Resources.AddBlue24
        Me.bNewSubItem.ImagePaddingHorizontal = 24
        Me.bNewSubItem.Name = "bNewSubItem"
        Me.bNewSubItem.Text = "ADD SUBITEM"
        Me.bNewSubItem.Visible = False
        '
        'bEdit
        '
        Me.bEdit.Image = Global.My.Resources.Resources.pencil32si
        Me.bEdit.ImagePaddingHorizontal = 24
        Me.bEdit.Name = "bEdit"
        Me.bEdit.Text = "Edit"
        Me.bEdit.Visible = False
        '
        'bChoose
        '
        Me.bChoose.Image = Global.My.Resources.Resources.ok32is
        Me.bChoose.ImagePaddingHorizontal = 24
        Me.bChoose.Name = "bChoose"
        Me.bChoose.Text = "Choose"
        Me.bChoose.Visible = False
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
        'PathNavigator1
        '
        '
        '
        '
        Me.PathNavigator1.BackgroundStyle.Class = "ProgressSteps"
        Me.PathNavigator1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PathNavigator1.ContainerControlProcessDialogKey = True
        Me.PathNavigator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PathNavigator1.FontSize = 0.0!
        Me.PathNavigator1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.PathNavigator1.Location = New System.Drawing.Point(0, 41)
        Me.PathNavigator1.MaximumSize = New System.Drawing.Size(9000, 40)
        Me.PathNavigator1.MinimumSize = New System.Drawing.Size(20, 40)
        Me.PathNavigator1.Name = "PathNavigator1"
        Me.PathNavigator1.Size = New System.Drawing.Size(924, 40)
        Me.PathNavigator1.TabIndex = 4
        Me.PathNavigator1.Visible = False
        '
        'MetroTreeItemsEditor
        '
        Me.Controls.Add(Me.ItemPanel1)
        Me.Controls.Add(Me.PathNavigator1)
        Me.Controls.Add(Me.Bar1)
        Me.Name = "MetroTreeItemsEditor"
        Me.Size = New System.Drawing.Size(924, 483)
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ItemsContainer As MetroTreeItemsContainer
    Friend WithEvents ItemPanel1 As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents bUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bBegin As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bLeft As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bRight As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bEnd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bEnter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bClose As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PathNavigator1 As cc.NorlaRix.Control.Metro.MetroPathNavigator
    Friend WithEvents NavigatorContainer1 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents bNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bNewSubItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents bChoose As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
