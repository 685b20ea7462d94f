' Stand-in for DevComponents DotNetBar, written for this code base: the controls that show items
' (Bar, RibbonBar, ItemPanel, ProgressSteps, CrumbBar, RibbonControl). Each is a WinForms flow panel
' that shows its items' controls in order; a click on an item raises ItemClick.
Namespace DevComponents.DotNetBar

    ''' <summary>Base of the item controls: a flow panel of its items.</summary>
    <ToolboxItem(False)>
    Public Class ItemControl
        Inherits FlowLayoutPanel
        Implements IItemHost, ISupportInitialize

        Friend ReadOnly RootItem As New BaseItem()
        Private ReadOnly Shown As New List(Of Control)
        Private mInit As Integer
        Private mOrientation As eOrientation

        Public Event ItemClick As EventHandler
        Public Event ItemAdded As EventHandler
        Public Event ItemRemoved(ByVal sender As Object, ByVal e As ItemRemovedEventArgs)

        Public Sub New()
            RootItem.mHost = Me
            WrapContents = False
            Padding = New Padding(1)
            AddHandler RootItem.SubItems.ItemAdded, Sub(i) RaiseEvent ItemAdded(i, EventArgs.Empty)
            AddHandler RootItem.SubItems.ItemRemoved, Sub(i, n) RaiseEvent ItemRemoved(Me, New ItemRemovedEventArgs(i, n))
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return RootItem.SubItems
            End Get
        End Property

        Public Property Style As eDotNetBarStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property LicenseKey As String = ""
        Public Property AntiAlias As Boolean
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property ItemSpacing As Integer

        Public Property LayoutOrientation As eOrientation
            Get
                Return mOrientation
            End Get
            Set(ByVal value As eOrientation)
                mOrientation = value
                FlowDirection = If(value = eOrientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
            End Set
        End Property

        Public Sub RecalcLayout()
            ItemsChanged()
            PerformLayout()
            Invalidate()
        End Sub

        Public Sub RecalcSize()
            RecalcLayout()
        End Sub

        Friend Overridable Sub ItemsChanged() Implements IItemHost.ItemsChanged
            If mInit > 0 OrElse IsDisposed Then Return
            SyncViews(Me, Items, Shown)
        End Sub

        Friend Overridable Sub OnItemClick(ByVal Item As BaseItem) Implements IItemHost.OnItemClick
            RaiseEvent ItemClick(Item, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            For Each i As BaseItem In Items
                Dim c As ItemContainer = TryCast(i, ItemContainer)
                If c IsNot Nothing Then c.FitToHost()
            Next
            MyBase.OnLayout(levent)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInit += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mInit -= 1
            If mInit <= 0 Then
                mInit = 0
                ItemsChanged()
            End If
        End Sub
    End Class

    Public Class ItemRemovedEventArgs
        Inherits EventArgs
        Public ReadOnly Item As BaseItem
        Public ReadOnly Index As Integer
        Public Sub New(ByVal Item As BaseItem, ByVal Index As Integer)
            Me.Item = Item
            Me.Index = Index
        End Sub
    End Class

    ''' <summary>A tool bar.</summary>
    Public Class Bar
        Inherits ItemControl

        Public Sub New()
            BackColor = SystemColors.Control
        End Sub

        Public Property CanCustomize As Boolean = True
        Public Property IsMaximized As Boolean
        Public Property Stretch As Boolean

        Private mPaddingLeft As Integer
        Private mPaddingRight As Integer

        ''' <summary>Inner margins; a negative value is kept but shows as 0.</summary>
        Public Property PaddingLeft As Integer
            Get
                Return mPaddingLeft
            End Get
            Set(ByVal value As Integer)
                mPaddingLeft = value
                Padding = New Padding(Math.Max(value, 0), Padding.Top, Padding.Right, Padding.Bottom)
            End Set
        End Property

        Public Property PaddingRight As Integer
            Get
                Return mPaddingRight
            End Get
            Set(ByVal value As Integer)
                mPaddingRight = value
                Padding = New Padding(Padding.Left, Padding.Top, Math.Max(value, 0), Padding.Bottom)
            End Set
        End Property
    End Class

    ''' <summary>A group of a ribbon: its items with the bar's text as caption below.</summary>
    Public Class RibbonBar
        Inherits ItemControl

        Private Const CaptionHeight As Integer = 16

        Public Sub New()
            Padding = New Padding(2, 2, 2, CaptionHeight)
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property AutoOverflowEnabled As Boolean
        Public Property DialogLauncherVisible As Boolean
        Public Property ResizeItemsToFit As Boolean = True
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
        Public ReadOnly Property TitleStyle As New ElementStyle

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r As New Rectangle(0, Height - CaptionHeight, Width, CaptionHeight)
            TextRenderer.DrawText(e.Graphics, Text, Font, r, SystemColors.GrayText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    ''' <summary>A scrolling panel of items (tiles, buttons).</summary>
    Public Class ItemPanel
        Inherits ItemControl

        Public Sub New()
            AutoScroll = True
            BackColor = SystemColors.Window
        End Sub

        Public Property DragDropSupport As Boolean
        Public Property ItemWidth As Integer
        Public Property ReserveLeftSpace As Boolean
    End Class

    ''' <summary>One step of a ProgressSteps bar.</summary>
    Public Class StepItem
        Inherits BaseItem

        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String, ByVal Text As String)
            Me.Name = Name
            Me.Text = Text
        End Sub

        Friend Overrides Function CreateView() As Control
            Dim b As New ItemButton(Me)
            b.FlatAppearance.BorderSize = 1
            b.BackColor = SystemColors.ControlLight
            Return b
        End Function

        Friend Overrides Sub UpdateView()
            MyBase.UpdateView()
            If mView IsNot Nothing Then
                DirectCast(mView, ItemButton).FlatAppearance.BorderSize = 1
                mView.Margin = New Padding(0)
            End If
        End Sub
    End Class

    ''' <summary>A row of steps.</summary>
    Public Class ProgressSteps
        Inherits ItemControl

        Public Sub New()
            Padding = New Padding(0)
        End Sub
    End Class

    ''' <summary>An entry of a CrumbBar path.</summary>
    Public Class CrumbBarItem
        Inherits ButtonItem

        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String, ByVal Text As String)
            MyBase.New(Name, Text)
        End Sub
    End Class

    Public Class CrumbBarSelectionEventArgs
        Inherits EventArgs
        Public Cancel As Boolean
        Public ReadOnly NewSelectedItem As CrumbBarItem
        Public Sub New(ByVal NewSelectedItem As CrumbBarItem)
            Me.NewSelectedItem = NewSelectedItem
        End Sub
    End Class

    ''' <summary>A path bar: the selected item and its parents as buttons, each with a drop-down of
    ''' its sub-items to go deeper.</summary>
    Public Class CrumbBar
        Inherits ItemControl

        Private mSelected As CrumbBarItem

        Public Event SelectedItemChanging(ByVal sender As Object, ByVal e As CrumbBarSelectionEventArgs)
        Public Event SelectedItemChanged(ByVal sender As Object, ByVal e As CrumbBarSelectionEventArgs)

        Public Sub New()
            BackColor = SystemColors.Window
            Padding = New Padding(1)
        End Sub

        Public Property SelectedItem As CrumbBarItem
            Get
                Return mSelected
            End Get
            Set(ByVal value As CrumbBarItem)
                If value Is mSelected Then Return
                Dim e As New CrumbBarSelectionEventArgs(value)
                RaiseEvent SelectedItemChanging(Me, e)
                If e.Cancel Then Return
                mSelected = value
                ItemsChanged()
                RaiseEvent SelectedItemChanged(Me, e)
            End Set
        End Property

        ''' <summary>Shows the path from the root to the selected item.</summary>
        Friend Overrides Sub ItemsChanged()
            If IsDisposed Then Return
            If mSelected IsNot Nothing AndAlso Not IsInTree(mSelected) Then mSelected = Nothing
            SuspendLayout()
            Do While Controls.Count > 0
                Controls(0).Dispose()
            Loop
            Dim Path As New List(Of BaseItem)
            Dim i As BaseItem = mSelected
            Do While i IsNot Nothing AndAlso i IsNot RootItem
                Path.Insert(0, i)
                i = i.Parent
            Loop
            If Path.Count = 0 AndAlso Items.Count > 0 Then Path.Add(Items(0))
            For Each Item As BaseItem In Path
                Dim Crumb As New Button()
                Crumb.FlatStyle = FlatStyle.Flat
                Crumb.FlatAppearance.BorderSize = 0
                Crumb.AutoSize = True
                Crumb.AutoSizeMode = AutoSizeMode.GrowAndShrink
                Crumb.Margin = New Padding(0)
                Crumb.Text = Markup.Strip(Item.Text)
                Dim b As ButtonItem = TryCast(Item, ButtonItem)
                If b IsNot Nothing Then Crumb.Image = b.Image
                Crumb.TextImageRelation = TextImageRelation.ImageBeforeText
                Dim Target As CrumbBarItem = TryCast(Item, CrumbBarItem)
                AddHandler Crumb.Click, Sub() SelectedItem = Target
                Controls.Add(Crumb)
                If Item.SubItems.Count > 0 OrElse Item Is mSelected Then
                    Dim Arrow As New Button()
                    Arrow.FlatStyle = FlatStyle.Flat
                    Arrow.FlatAppearance.BorderSize = 0
                    Arrow.Size = New Size(16, Crumb.PreferredSize.Height)
                    Arrow.Margin = New Padding(0)
                    Arrow.Text = ChrW(&H203A)
                    Dim Owner As BaseItem = Item
                    AddHandler Arrow.Click, Sub() ShowSubItems(Owner, Arrow)
                    Controls.Add(Arrow)
                End If
            Next
            ResumeLayout(True)
        End Sub

        Private Function IsInTree(ByVal Item As BaseItem) As Boolean
            Do While Item IsNot Nothing
                If Item Is RootItem Then Return True
                Item = Item.Parent
            Loop
            Return False
        End Function

        Private Sub ShowSubItems(ByVal Owner As BaseItem, ByVal Arrow As Control)
            Dim Menu As New ContextMenuStrip()
            For Each s As BaseItem In Owner.SubItems
                Dim Target As CrumbBarItem = TryCast(s, CrumbBarItem)
                Dim b As ButtonItem = TryCast(s, ButtonItem)
                Dim Entry As ToolStripItem = Menu.Items.Add(Markup.Strip(s.Text), If(b Is Nothing, Nothing, b.Image))
                AddHandler Entry.Click, Sub() SelectedItem = Target
            Next
            If Menu.Items.Count = 0 Then Menu.Dispose() : Return
            AddHandler Menu.Closed, Sub() DisposeLater(Menu)
            Menu.Show(Arrow, New Point(0, Arrow.Height))
        End Sub

        Friend Overrides Sub OnItemClick(ByVal Item As BaseItem)
            MyBase.OnItemClick(Item)
            Dim c As CrumbBarItem = TryCast(Item, CrumbBarItem)
            If c IsNot Nothing Then SelectedItem = c
        End Sub
    End Class

    ''' <summary>The page of a ribbon tab; holds its ribbon bars.</summary>
    Public Class RibbonPanel
        Inherits Panel

        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle
    End Class

    ''' <summary>A tab of a ribbon; checking it shows its panel.</summary>
    Public Class RibbonTabItem
        Inherits ButtonItem

        Private mPanel As RibbonPanel

        Public Property Group As RibbonTabItemGroup

        Public Property Panel As RibbonPanel
            Get
                Return mPanel
            End Get
            Set(ByVal value As RibbonPanel)
                mPanel = value
                If value IsNot Nothing Then value.Visible = Checked
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
            If Checked Then
                Dim Ribbon As RibbonControl = TryCast(ContainerControl, RibbonControl)
                If Ribbon IsNot Nothing Then Ribbon.SelectTab(Me)
            End If
            If mPanel IsNot Nothing Then
                mPanel.Visible = Checked
                If Checked Then mPanel.BringToFront()
            End If
            MyBase.OnCheckedChanged(e)
        End Sub

        Friend Overrides Sub PerformUserClick(ByVal View As Control)
            If Not Enabled Then Return
            Checked = True
            OnClick(EventArgs.Empty)
        End Sub

        Friend Overrides ReadOnly Property DisplayText As String
            Get
                Return Markup.Strip(Text)
            End Get
        End Property
    End Class

    ''' <summary>A titled group of ribbon tabs.</summary>
    Public Class RibbonTabItemGroup
        Inherits Component

        Public Property Name As String = ""
        Public Property GroupTitle As String = ""
        Public Property Color As eRibbonTabGroupColor
        Public ReadOnly Property Style As New ElementStyle
    End Class

    Public Class RibbonTabItemGroupCollection
        Inherits System.Collections.ObjectModel.Collection(Of RibbonTabItemGroup)

        Public Sub AddRange(ByVal Groups As RibbonTabItemGroup())
            For Each g As RibbonTabItemGroup In Groups
                Add(g)
            Next
        End Sub
    End Class

    ''' <summary>A ribbon: a strip of tabs (and other items) above the panel of the checked tab.</summary>
    Public Class RibbonControl
        Inherits ContainerControl
        Implements IItemHost

        Private ReadOnly Strip As New FlowLayoutPanel()
        Private ReadOnly RootItem As New BaseItem()
        Private ReadOnly Shown As New List(Of Control)

        Public Event ItemClick As EventHandler

        Public Sub New()
            RootItem.mHost = Me
            Strip.Dock = DockStyle.Top
            Strip.AutoSize = True
            Strip.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Strip.WrapContents = False
            Strip.MinimumSize = New Size(0, 24)
            Controls.Add(Strip)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return RootItem.SubItems
            End Get
        End Property

        Public ReadOnly Property TabGroups As New RibbonTabItemGroupCollection
        Public Property Style As eDotNetBarStyle
        Public Property AntiAlias As Boolean
        Public Property CaptionVisible As Boolean
        Public Property MdiSystemItemVisible As Boolean
        Public Property TabGroupHeight As Integer
        Public Property TabGroupsVisible As Boolean
        Public Property LicenseKey As String = ""

        Private ReadOnly Property SelectedRibbonTabItem As RibbonTabItem
            Get
                For Each i As BaseItem In Items
                    Dim t As RibbonTabItem = TryCast(i, RibbonTabItem)
                    If t IsNot Nothing AndAlso t.Checked Then Return t
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>Unchecks the other tabs when Tab is checked.</summary>
        Friend Sub SelectTab(ByVal Tab As RibbonTabItem)
            For Each i As BaseItem In Items
                Dim t As RibbonTabItem = TryCast(i, RibbonTabItem)
                If t IsNot Nothing AndAlso t IsNot Tab Then t.Checked = False
            Next
        End Sub

        Private Sub ItemsChanged() Implements IItemHost.ItemsChanged
            If IsDisposed Then Return
            SyncViews(Strip, Items, Shown)
            If SelectedRibbonTabItem Is Nothing Then
                For Each i As BaseItem In Items
                    Dim t As RibbonTabItem = TryCast(i, RibbonTabItem)
                    If t IsNot Nothing AndAlso t.Visible Then t.Checked = True : Exit For
                Next
            End If
        End Sub

        Private Sub OnItemClick(ByVal Item As BaseItem) Implements IItemHost.OnItemClick
            RaiseEvent ItemClick(Item, EventArgs.Empty)
        End Sub

        ''' <summary>The tab strip docks first, so the panels fill the space below it.</summary>
        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot Strip Then Strip.SendToBack()
            Dim t As RibbonTabItem = SelectedRibbonTabItem
            Dim p As RibbonPanel = TryCast(e.Control, RibbonPanel)
            If p IsNot Nothing AndAlso (t Is Nothing OrElse t.Panel IsNot p) Then
                Dim Owner As Boolean = False
                For Each i As BaseItem In Items
                    Dim x As RibbonTabItem = TryCast(i, RibbonTabItem)
                    If x IsNot Nothing AndAlso x.Panel Is p Then Owner = True
                Next
                If Owner Then p.Visible = False
            End If
        End Sub
    End Class

End Namespace
