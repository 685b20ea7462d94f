' Stand-in for DevComponents DotNetBar, written for this code base: tab strips. A SuperTabStrip is a
' flow panel of tab buttons (SuperTabItem); clicking one selects it, with a cancellable Changing and a
' Changed event. A SuperTabControl adds the panels: the selected tab's panel is shown.
Imports DevComponents.DotNetBar.Rendering

Namespace DevComponents.DotNetBar

    Public Class SuperTabStripSelectedTabChangingEventArgs
        Inherits EventArgs
        Public Cancel As Boolean
        Public ReadOnly OldValue As SuperTabItem
        Public ReadOnly NewValue As SuperTabItem
        Public ReadOnly EventSource As Object
        Public Sub New(ByVal OldValue As SuperTabItem, ByVal NewValue As SuperTabItem, ByVal EventSource As Object)
            Me.OldValue = OldValue
            Me.NewValue = NewValue
            Me.EventSource = EventSource
        End Sub
    End Class

    Public Class SuperTabStripSelectedTabChangedEventArgs
        Inherits EventArgs
        Public ReadOnly OldValue As SuperTabItem
        Public ReadOnly NewValue As SuperTabItem
        Public ReadOnly EventSource As Object
        Public Sub New(ByVal OldValue As SuperTabItem, ByVal NewValue As SuperTabItem, ByVal EventSource As Object)
            Me.OldValue = OldValue
            Me.NewValue = NewValue
            Me.EventSource = EventSource
        End Sub
    End Class

    ''' <summary>A tab: a button in the strip; with a SuperTabControl its panel is AttachedControl.</summary>
    Public Class SuperTabItem
        Inherits ButtonItem

        Private mTabColor As SuperTabItemColorTable
        Private mCloseButtonVisible As Boolean = True

        Public Event TabColorChanged As EventHandler

        Public Property AttachedControl As Control

        Public Property TabColor As SuperTabItemColorTable
            Get
                Return mTabColor
            End Get
            Set(ByVal value As SuperTabItemColorTable)
                mTabColor = value
                UpdateView()
                RaiseEvent TabColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property CloseButtonVisible As Boolean
            Get
                Return mCloseButtonVisible
            End Get
            Set(ByVal value As Boolean)
                mCloseButtonVisible = value
                UpdateView()
            End Set
        End Property

        Public ReadOnly Property TabStrip As SuperTabStrip
            Get
                Return TryCast(ContainerControl, SuperTabStrip)
            End Get
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return TabStrip IsNot Nothing AndAlso TabStrip.SelectedTab Is Me
            End Get
        End Property

        Private ReadOnly Property ShowsClose As Boolean
            Get
                Return mCloseButtonVisible AndAlso TabStrip IsNot Nothing AndAlso TabStrip.CloseButtonOnTabsVisible
            End Get
        End Property

        Friend Overrides ReadOnly Property IsChecked As Boolean
            Get
                Return IsSelected
            End Get
        End Property

        Friend Overrides ReadOnly Property DisplayText As String
            Get
                Return Markup.Strip(Text) & If(ShowsClose, "  " & ChrW(&HD7), "")
            End Get
        End Property

        Friend Overrides Sub UpdateView()
            MyBase.UpdateView()
            If mView Is Nothing OrElse mTabColor Is Nothing Then Return
            Dim State As SuperTabItemStateColorTable = If(IsSelected, mTabColor.Default.Selected, mTabColor.Default.Normal)
            If State Is Nothing Then Return
            If Not State.Background.FirstColor.IsEmpty Then mView.BackColor = State.Background.FirstColor
            If Not State.Text.IsEmpty Then mView.ForeColor = State.Text
        End Sub

        ''' <summary>A click selects the tab; a click on its close mark closes it.</summary>
        Friend Overrides Sub PerformUserClick(ByVal View As Control)
            If Not Enabled OrElse TabStrip Is Nothing Then Return
            If ShowsClose AndAlso View IsNot Nothing AndAlso View.PointToClient(Cursor.Position).X >= View.Width - 16 Then
                TabStrip.CloseTab(Me)
                Return
            End If
            TabStrip.SelectTab(Me, Me)
            OnClick(EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The menu and close buttons at the end of a tab strip.</summary>
    Public Class SuperTabControlBox
        Inherits BaseItem

        Friend Strip As SuperTabStrip
        Public ReadOnly Property MenuBox As New ButtonItem("", ChrW(&H25BE))
        Public ReadOnly Property CloseBox As New ButtonItem("", ChrW(&HD7))

        Public Sub New()
            AddHandler MenuBox.Click, Sub() If Strip IsNot Nothing Then Strip.ShowTabMenu(MenuBox)
            AddHandler CloseBox.Click, Sub() If Strip IsNot Nothing AndAlso Strip.SelectedTab IsNot Nothing Then Strip.CloseTab(Strip.SelectedTab)
        End Sub

        Friend Overrides Function CreateView() As Control
            Dim p As New FlowLayoutPanel()
            p.AutoSize = True
            p.AutoSizeMode = AutoSizeMode.GrowAndShrink
            p.WrapContents = False
            p.Margin = New Padding(6, 0, 0, 0)
            Return p
        End Function

        Friend Overrides Sub UpdateView()
            If mView Is Nothing Then Return
            mView.Visible = Visible
            Dim Views As New List(Of Control)
            SyncViews(mView, If(SubItems.Count > 0, DirectCast(SubItems, IEnumerable(Of BaseItem)), {MenuBox, CloseBox}), Views)
        End Sub
    End Class

    ''' <summary>A strip of tabs.</summary>
    Public Class SuperTabStrip
        Inherits ItemControl

        Private mSelected As SuperTabItem
        Private mAlignment As eTabStripAlignment
        Private ReadOnly mControlBox As New SuperTabControlBox()
        Private ReadOnly Shown As New List(Of Control)

        Public Event SelectedTabChanging(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangingEventArgs)
        Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangedEventArgs)
        Public Sub New()
            mControlBox.Strip = Me
            mControlBox.Visible = False
            BackColor = SystemColors.Control
        End Sub

        Public ReadOnly Property Tabs As SubItemsCollection
            Get
                Return Items
            End Get
        End Property

        Public ReadOnly Property ControlBox As SuperTabControlBox
            Get
                Return mControlBox
            End Get
        End Property

        Public ReadOnly Property TabStripColor As New SuperTabColorTable
        Public Property TabStyle As eSuperTabStyle
        Public Property TabLayoutType As eSuperTabLayoutType
        Public Property TabVerticalSpacing As Integer
        Public Property ReorderTabsEnabled As Boolean = True
        Public Property CloseButtonOnTabsVisible As Boolean

        ''' <summary>Tabs run across for Top and Bottom, down for Left and Right.</summary>
        Public Property TabAlignment As eTabStripAlignment
            Get
                Return mAlignment
            End Get
            Set(ByVal value As eTabStripAlignment)
                mAlignment = value
                LayoutOrientation = If(value = eTabStripAlignment.Left OrElse value = eTabStripAlignment.Right, eOrientation.Vertical, eOrientation.Horizontal)
            End Set
        End Property

        Public Property SelectedTab As SuperTabItem
            Get
                Return mSelected
            End Get
            Set(ByVal value As SuperTabItem)
                SelectTab(value, Nothing)
            End Set
        End Property

        Friend Sub SelectTab(ByVal Tab As SuperTabItem, ByVal Source As Object)
            If Tab Is mSelected Then Return
            Dim Old As SuperTabItem = mSelected
            Dim e As New SuperTabStripSelectedTabChangingEventArgs(Old, Tab, Source)
            RaiseEvent SelectedTabChanging(Me, e)
            If e.Cancel Then Return
            mSelected = Tab
            If Old IsNot Nothing Then Old.Refresh()
            If Tab IsNot Nothing Then Tab.Refresh()
            OnSelectedTabChanged(Old, Tab)
            RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs(Old, Tab, Source))
        End Sub

        Friend Overridable Sub OnSelectedTabChanged(ByVal OldTab As SuperTabItem, ByVal NewTab As SuperTabItem)
        End Sub

        ''' <summary>Closes a tab: it leaves the strip.</summary>
        Friend Overridable Sub CloseTab(ByVal Tab As SuperTabItem)
            Tabs.Remove(Tab)
        End Sub

        Friend Sub ShowTabMenu(ByVal Box As ButtonItem)
            Dim Menu As New ContextMenuStrip()
            For Each i As BaseItem In Tabs
                Dim Tab As SuperTabItem = TryCast(i, SuperTabItem)
                If Tab Is Nothing OrElse Not Tab.Visible Then Continue For
                Dim Entry As New ToolStripMenuItem(Markup.Strip(Tab.Text)) With {.Checked = Tab Is mSelected}
                AddHandler Entry.Click, Sub() SelectTab(Tab, Entry)
                Menu.Items.Add(Entry)
            Next
            AddHandler Menu.Closed, Sub() DisposeLater(Menu)
            Dim v As Control = Box.mView
            If v IsNot Nothing Then Menu.Show(v, New Point(0, v.Height)) Else Menu.Show(Cursor.Position)
        End Sub

        ''' <summary>Shows the tabs and the control box; keeps a selected tab while there are tabs.</summary>
        Friend Overrides Sub ItemsChanged()
            If IsDisposed Then Return
            If mSelected IsNot Nothing AndAlso Not Tabs.Contains(mSelected) Then
                Dim Old As SuperTabItem = mSelected
                mSelected = Nothing
                Dim First As SuperTabItem = FirstVisibleTab()
                If First IsNot Nothing Then SelectTab(First, Nothing) Else OnSelectedTabChanged(Old, Nothing)
            End If
            Dim All As New List(Of BaseItem)(Tabs)
            All.Add(mControlBox)
            SyncViews(Me, All, Shown)
            If mSelected Is Nothing Then
                Dim First As SuperTabItem = FirstVisibleTab()
                If First IsNot Nothing Then SelectTab(First, Nothing)
            End If
        End Sub

        Private Function FirstVisibleTab() As SuperTabItem
            For Each i As BaseItem In Tabs
                Dim t As SuperTabItem = TryCast(i, SuperTabItem)
                If t IsNot Nothing AndAlso t.Visible Then Return t
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The panel of a SuperTabControl tab (the tab's AttachedControl).</summary>
    Public Class SuperTabControlPanel
        Inherits Panel
    End Class

    ''' <summary>Tabs with panels: a SuperTabStrip above the panel of the selected tab.</summary>
    Public Class SuperTabControl
        Inherits ContainerControl
        Implements ISupportInitialize

        Private WithEvents mStrip As New PanelStrip()

        Public Event SelectedTabChanging(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangingEventArgs)
        Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangedEventArgs)

        ''' <summary>The strip of a SuperTabControl; shows the selected tab's panel.</summary>
        Private Class PanelStrip
            Inherits SuperTabStrip
            Friend Owner As SuperTabControl
            Friend Overrides Sub OnSelectedTabChanged(ByVal OldTab As SuperTabItem, ByVal NewTab As SuperTabItem)
                If Owner IsNot Nothing Then Owner.ShowPanel(NewTab)
            End Sub
            ''' <summary>A closed tab takes its panel with it.</summary>
            Friend Overrides Sub CloseTab(ByVal Tab As SuperTabItem)
                MyBase.CloseTab(Tab)
                If Owner IsNot Nothing AndAlso Tab.AttachedControl IsNot Nothing Then Owner.Controls.Remove(Tab.AttachedControl)
            End Sub
        End Class

        Public Sub New()
            mStrip.Owner = Me
            mStrip.Dock = DockStyle.Top
            mStrip.AutoSize = True
            mStrip.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Controls.Add(mStrip)
        End Sub

        Public ReadOnly Property TabStrip As SuperTabStrip
            Get
                Return mStrip
            End Get
        End Property

        Public ReadOnly Property Tabs As SubItemsCollection
            Get
                Return mStrip.Tabs
            End Get
        End Property

        Public ReadOnly Property ControlBox As SuperTabControlBox
            Get
                Return mStrip.ControlBox
            End Get
        End Property

        Public Property SelectedTab As SuperTabItem
            Get
                Return mStrip.SelectedTab
            End Get
            Set(ByVal value As SuperTabItem)
                mStrip.SelectedTab = value
            End Set
        End Property

        Public Property CloseButtonOnTabsVisible As Boolean
            Get
                Return mStrip.CloseButtonOnTabsVisible
            End Get
            Set(ByVal value As Boolean)
                mStrip.CloseButtonOnTabsVisible = value
                For Each t As BaseItem In Tabs
                    t.Refresh()
                Next
            End Set
        End Property

        Public Property TabStyle As eSuperTabStyle
            Get
                Return mStrip.TabStyle
            End Get
            Set(ByVal value As eSuperTabStyle)
                mStrip.TabStyle = value
            End Set
        End Property

        Public Property TabAlignment As eTabStripAlignment
            Get
                Return mStrip.TabAlignment
            End Get
            Set(ByVal value As eTabStripAlignment)
                mStrip.TabAlignment = value
                mStrip.Dock = If(value = eTabStripAlignment.Left, DockStyle.Left, If(value = eTabStripAlignment.Right, DockStyle.Right, If(value = eTabStripAlignment.Bottom, DockStyle.Bottom, DockStyle.Top)))
            End Set
        End Property

        Public ReadOnly Property TabStripColor As SuperTabColorTable
            Get
                Return mStrip.TabStripColor
            End Get
        End Property

        Public Property LicenseKey As String = ""
        Public Property Style As eDotNetBarStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle

        Private Sub ShowPanel(ByVal Tab As SuperTabItem)
            For Each c As Control In Controls
                If c IsNot mStrip Then c.Visible = Tab IsNot Nothing AndAlso Tab.AttachedControl Is c
            Next
            If Tab IsNot Nothing AndAlso Tab.AttachedControl IsNot Nothing Then Tab.AttachedControl.BringToFront()
        End Sub

        ''' <summary>The strip docks first, so the panels fill the space beside it.</summary>
        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot mStrip Then
                mStrip.SendToBack()
                e.Control.Visible = SelectedTab IsNot Nothing AndAlso SelectedTab.AttachedControl Is e.Control
            End If
        End Sub

        Private Sub mStrip_SelectedTabChanging(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangingEventArgs) Handles mStrip.SelectedTabChanging
            RaiseEvent SelectedTabChanging(Me, e)
        End Sub

        Private Sub mStrip_SelectedTabChanged(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangedEventArgs) Handles mStrip.SelectedTabChanged
            RaiseEvent SelectedTabChanged(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mStrip.BeginInit()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mStrip.EndInit()
            ShowPanel(SelectedTab)
        End Sub
    End Class

End Namespace
