' Builds a DevComponents DotNetBar ribbon from abstract tab, bar and item descriptions, and
' implements IRibbonControl on top of it. AddTabItem creates one RibbonPanel per tab and fills it
' through AddBars, which calls AddItems for each bar, which calls AddSubItems for nested entries.
' Each description gets its BoundItem set to the DotNetBar object built for it. A tab and its
' panel are linked only by name, since the panel is called "ribbonPanel" plus the tab name, and
' RemoveTabItem relies on that naming to find both.
Imports cc.NorlaRix.Control.Bar.Ribbon
Imports DevComponents.DotNetBar

Namespace cc.NorlaRix.Control
Public Class DCRibbonControl
    Implements IRibbonControl

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub AddTabItem(ByVal Item As Bar.Ribbon.IRibbonTabItem) Implements Bar.Ribbon.IRibbonControl.AddTabItem
        ' Passing the current item count as the position appends the tab after every existing
        ' item.
        AddTabItem(Item, Me.Items.Count)
    End Sub

    Public Sub AddTabItem(ByVal Item As Bar.Ribbon.IRibbonTabItem, ByVal Position As Integer) Implements Bar.Ribbon.IRibbonControl.AddTabItem


        Dim RibbonPanel = New DevComponents.DotNetBar.RibbonPanel()
        ' Layout stays suspended while bars and items are added and is resumed without a forced
        ' relayout at the end of the method.
        RibbonPanel.SuspendLayout()
        RibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        RibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        RibbonPanel.Location = New System.Drawing.Point(0, 56)
        ' RemoveTabItem(String) finds the panel by this exact prefix, so both places must change
        ' together.
        RibbonPanel.Name = "ribbonPanel" & Item.Name
        RibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)

        RibbonPanel.Size = New System.Drawing.Size(705, 88)
        AddBars(RibbonPanel, Item.RibbonBars)
        Me.Controls.Add(RibbonPanel)

        ' Before a checked tab is added, the first tab found checked is unchecked and the loop
        ' stops there. This keeps the new tab from competing with an existing selection.
        If Item.Checked Then
            For Each i As DevComponents.DotNetBar.BaseItem In Me.Items
                If TypeOf i Is DevComponents.DotNetBar.RibbonTabItem Then
                    Dim TabItem As DevComponents.DotNetBar.RibbonTabItem = DirectCast(i, DevComponents.DotNetBar.RibbonTabItem)
                    If TabItem.Checked Then
                        TabItem.Checked = False
                        Exit For
                    End If
                End If
            Next
        End If

        Dim RibbonTabItem As DevComponents.DotNetBar.RibbonTabItem = New DevComponents.DotNetBar.RibbonTabItem()
        RibbonTabItem.ImagePaddingHorizontal = 8
        RibbonTabItem.Name = Item.Name
        ' The description is bound before the tab enters Items, so callers can reach the DotNetBar
        ' tab through BoundItem.
        Item.BoundItem = RibbonTabItem
        RibbonTabItem.Panel = RibbonPanel
        Me.Items.Add(RibbonTabItem, Position)
        ' The tab is checked only after its Panel is set and it is in Items, so selecting it has a
        ' panel to show.
        If Item.Checked Then RibbonTabItem.Checked = True

        RibbonPanel.ResumeLayout(False)

    End Sub

    Private Sub AddBars(ByVal RibbonPanel As DevComponents.DotNetBar.RibbonPanel, ByVal Bars As Bar.Ribbon.RibbonBars)

        For Each Item As Bar.Ribbon.IRibbonBar In Bars

            Dim RibbonBar As DevComponents.DotNetBar.RibbonBar = New DevComponents.DotNetBar.RibbonBar()

            RibbonBar.AntiAlias = False
            RibbonBar.AutoOverflowEnabled = True
            RibbonBar.DialogLauncherVisible = True
            RibbonBar.Dock = System.Windows.Forms.DockStyle.Left
            RibbonBar.Location = New System.Drawing.Point(394, 0)
            RibbonBar.Name = Item.Name
            RibbonBar.Size = New System.Drawing.Size(120, 85)
            RibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
            ' Binding happens before AddItems runs, so the bar is already reachable when its items
            ' are built.
            Item.BoundItem = RibbonBar
            AddItems(RibbonBar, Item.Items)
            RibbonPanel.Controls.Add(RibbonBar)
        Next

    End Sub

    Private Sub AddItems(ByVal RibbonBar As DevComponents.DotNetBar.RibbonBar, ByVal Items As Bar.Ribbon.RibbonBarItems)
        ' Plain buttons are grouped into vertical ItemContainers. For items A, B (BeginGroup), C
        ' (has Control) and D, the result is [A], [B], hosted C, then [D].
        Dim Container As ItemContainer = Nothing
        For Each Item As Bar.Ribbon.IRibbonBarItem In Items

            If Item.Control Is Nothing Then
                ' A new container starts at the first button, after a hosted control, or whenever
                ' BeginGroup is set.
                If Container Is Nothing OrElse Item.BeginGroup Then
                    Container = New ItemContainer()
                    Container.ItemSpacing = 3
                    Container.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
                    Container.MinimumSize = New System.Drawing.Size(0, 0)
                    Container.Name = "itemContainer" & RibbonBar.Name
                    Container.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
                    RibbonBar.Items.Add(Container)
                End If
                Dim ButtonItem As DevComponents.DotNetBar.ButtonItem = New DevComponents.DotNetBar.ButtonItem(Item.Name, Item.Text)
                Item.BoundItem = ButtonItem
                ButtonItem.AutoExpandOnClick = True
                ButtonItem.ImagePaddingHorizontal = 8
                ButtonItem.ImagePosition = Item.ImagePosition
                ButtonItem.ButtonStyle = eButtonStyle.ImageAndText
                Container.SubItems.Add(ButtonItem)
                AddSubItems(ButtonItem, Item.SubItems)
            Else
                ' Clearing the container makes the next plain button open a new group after this
                ' control.
                Container = Nothing
                Dim ControlContainerItem = New DevComponents.DotNetBar.ControlContainerItem()
                Item.BoundItem = ControlContainerItem
                ControlContainerItem.AllowItemResize = True
                ControlContainerItem.Control = Item.Control
                ControlContainerItem.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
                ControlContainerItem.Name = "ControlContainerItem" & Item.Name
                RibbonBar.Items.Add(ControlContainerItem)
                ' Sub items of a hosted control are attached to the ControlContainerItem itself.
                AddSubItems(ControlContainerItem, Item.SubItems)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Every sub item becomes a ButtonItem, because Item.Control is not consulted here. Grouping
    ''' follows the same BeginGroup rule as AddItems.
    ''' </summary>
    Private Sub AddSubItems(ByVal ButtonItem As DevComponents.DotNetBar.BaseItem, ByVal SubItems As Bar.Ribbon.RibbonBarItemItems)
        Dim Container As ItemContainer = Nothing
        For Each Item As Bar.Ribbon.IRibbonBarItem In SubItems
            Dim ButtonItem2 As DevComponents.DotNetBar.ButtonItem = New DevComponents.DotNetBar.ButtonItem(Item.Name, Item.Text)
            Item.BoundItem = ButtonItem2
            ButtonItem2.AutoExpandOnClick = True
            ButtonItem2.ImagePaddingHorizontal = 8
            ButtonItem2.ImagePosition = Item.ImagePosition
            ButtonItem2.ButtonStyle = eButtonStyle.ImageAndText
            If Container Is Nothing OrElse Item.BeginGroup Then
                Container = New ItemContainer()
                Container.ItemSpacing = 3
                Container.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
                Container.MinimumSize = New System.Drawing.Size(0, 0)
                ' The container is named after the first item of its group.
                Container.Name = "SubItemContainer" & Item.Name
                Container.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
                ButtonItem.SubItems.Add(Container)
            End If
            Container.SubItems.Add(ButtonItem2)
        Next
    End Sub


    ''' <summary>
    ''' A tab is matched by name only, so two tabs with the same name cannot be told apart.
    ''' </summary>
    Public Sub RemoveTabItem(ByVal Item As Bar.Ribbon.IRibbonTabItem) Implements Bar.Ribbon.IRibbonControl.RemoveTabItem
        RemoveTabItem(Item.Name)
    End Sub

    Public Sub RemoveTabItem(ByVal Name As String) Implements Bar.Ribbon.IRibbonControl.RemoveTabItem
        ' Only the first matching panel is removed. Exit For is required because a For Each
        ' enumerator must not continue after its collection has been modified. If nothing matches,
        ' nothing happens.
        For Each Item As System.Windows.Forms.Control In Me.Controls
            If TypeOf Item Is DevComponents.DotNetBar.RibbonPanel Then
                If Item.Name = "ribbonPanel" & Name Then
                    Me.Controls.Remove(Item)
                    Exit For
                End If
            End If
        Next

        ' The tab is removed in a separate pass after its panel, using the same first-match rule.
        For Each Item As DevComponents.DotNetBar.BaseItem In Me.Items
            If TypeOf Item Is DevComponents.DotNetBar.RibbonTabItem Then
                If Item.Name = Name Then
                    Me.Items.Remove(Item)
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' This overload is late-bound on Object, so the argument must expose checked and Panel at run
    ''' time. It inserts at position 0 and does not uncheck other tabs.
    ''' </summary>
    Public Sub AddTabItem(ByVal LicensedTabItem As Object)
        Dim IsChecked As Boolean = LicensedTabItem.checked
        ' Checked is cleared while the item is inserted and restored only once both its panel and
        ' the item are in place.
        LicensedTabItem.checked = False
        Me.Controls.Add(LicensedTabItem.Panel)
        Me.Items.Add(LicensedTabItem, 0)
        If IsChecked Then LicensedTabItem.checked = True
    End Sub


End Class
End Namespace
