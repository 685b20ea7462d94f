' Turns a DotNetBar Bar into a right-click popup menu for a Windows Forms control. Each time the
' menu is shown, ShowMenu rebuilds its sub-items as copies of the Bar's items. SetProps links
' every copy to its source through Tag, so a click on a copy is passed on as a click on the
' source. Enabled, Visible and Checked changes on source items are mirrored onto the current
' copies, and HideMenu discards the copies through Clear. The control and up to three of its
' ancestors are watched: a right mouse-up shows the menu, while a click on the control or the
' pointer entering an ancestor hides it.
Imports DevComponents.DotNetBar
Imports System.Windows.Forms

Namespace cc.NorlaRix.Control
''' <summary>
''' The menu is this ButtonItem itself; its SubItems hold only copies, while the Bar keeps the real
''' items.
''' </summary>
Public Class DCContextMenu
    Inherits ButtonItem

    ''' <summary>
    ''' Source of the menu entries; its Items are copied on every show and searched by name in
    ''' GetItem(String).
    ''' </summary>
    Private ReadOnly Bar As DevComponents.DotNetBar.Bar
    ''' <summary>
    ''' These are declared WithEvents so the Handles clauses below follow whatever control is
    ''' assigned; setting a field to Nothing detaches those handlers.
    ''' </summary>
    Private WithEvents ParentControl As Global.System.Windows.Forms.Control
    Private WithEvents ParentControlParent As Global.System.Windows.Forms.Control
    Private WithEvents ParentControlParentParent As Global.System.Windows.Forms.Control
    Private WithEvents ParentControlParentParentParent As Global.System.Windows.Forms.Control
    Private Control As Global.System.Windows.Forms.Control
    ''' <summary>
    ''' When True, ShowMenu returns before raising any event.
    ''' </summary>
    Public IsHidden As Boolean
    Private WithEvents ButtonItem As BaseItem
    ''' <summary>
    ''' Holds source items of the IDCContextMenuItem kind whose clones were swapped into the menu;
    ''' Clear calls Quit on each and empties the list.
    ''' </summary>
    Private DCItems As New DCContextMenuItems()
    ''' <summary>
    ''' True only while Button_Click raises Click on a source item, so OfButton_Click can tell that
    ''' click from one made on the source directly.
    ''' </summary>
    Private OnItemClick As Boolean
    ''' <summary>
    ''' Set by ShowMenu and cleared by HideMenu; HideMenu does nothing unless it is True, so
    ''' BeforeHide never fires for a menu that was not shown.
    ''' </summary>
    Private IsExpanded As Boolean

    ''' <summary>
    ''' Records the control and walks at most three Parent levels up, stopping at the first Nothing;
    ''' a control placed directly on a form gets only the form as an ancestor.
    ''' </summary>
    Public Sub New(ByVal ParentControl As Global.System.Windows.Forms.Control, ByVal Bar As DevComponents.DotNetBar.Bar)
        MyBase.New
        Me.ParentControl = ParentControl
        If ParentControl IsNot Nothing Then
            ' The right-click shows this menu, not the control's own (Mono's TextBox has one built in).
            ParentControl.ContextMenu = Nothing
            Me.ParentControlParent = ParentControl.Parent
            If ParentControlParent IsNot Nothing Then
                Me.ParentControlParentParent = ParentControlParent.Parent
                If ParentControlParentParent IsNot Nothing Then Me.ParentControlParentParentParent = ParentControlParentParent.Parent
            End If
        End If
        Me.Bar = Bar
    End Sub

    ''' <summary>
    ''' Wires another control to the same show and hide logic; only the last control passed is kept,
    ''' so Quit unhooks just that one.
    ''' </summary>
    Public Sub AddParentControl(ByVal Control As Global.System.Windows.Forms.Control)
        Me.Control = Control
        AddHandler Control.MouseClick, AddressOf ParentControl_MouseClick
        AddHandler Control.MouseUp, AddressOf ParentControl_MouseUp
        AddHandler Control.MouseLeave, AddressOf ParentControl_MouseLeave
    End Sub

    ''' <summary>
    ''' Removes the copies one at a time from index 0 until none remain, then lets the swapped-in
    ''' items clean up through DCItems.Quit.
    ''' </summary>
    Public Sub Clear()
        Do While SubItems.Count > 0
            AddHandler SubItems.Item(0).Click, AddressOf Button_Click
            SubItems.Remove(0)
        Loop
        DCItems.Quit()
    End Sub

    ''' <summary>
    ''' Clears the copies, unhooks the control from AddParentControl and nulls the WithEvents
    ''' fields, which detaches every Handles handler on them.
    ''' </summary>
    Public Sub Quit()
        Me.Clear()
        If Me.Control IsNot Nothing Then
            RemoveHandler Me.Control.MouseClick, AddressOf ParentControl_MouseClick
            RemoveHandler Me.Control.MouseUp, AddressOf ParentControl_MouseUp
            RemoveHandler Me.Control.MouseLeave, AddressOf ParentControl_MouseLeave
        End If
        ParentControl = Nothing
        ParentControlParent = Nothing
        ParentControlParentParent = Nothing
        ParentControlParentParentParent = Nothing
    End Sub

    ''' <summary>
    ''' Searches the Bar's items, not the menu's copies, by Name; each item is checked before its
    ''' children, and its children before its later siblings, and the first match wins.
    ''' </summary>
    Public Function GetItem(ByVal Name As String) As BaseItem
        Return GetItem(Name, Bar.Items)
    End Function

    Private Function GetItem(ByVal Name As String, ByVal Items As SubItemsCollection) As BaseItem
        For Each Item As BaseItem In Items
            If Item.Name = Name Then Return Item
            If Item.SubItems.Count > 0 Then
                GetItem = GetItem(Name, Item.SubItems)
                If GetItem IsNot Nothing Then Exit Function
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the menu from one level of source items: leaf ButtonItems are recreated property by
    ''' property, any other item is cloned, and SetProps then wires the copies.
    ''' </summary>
    Private Sub CreateItems(ByVal OfItems As SubItemsCollection)
        Me.Clear()
        For Each Item As BaseItem In OfItems
            Dim NewItem As BaseItem
            Dim PopupItem As ButtonItem = TryCast(Item, ButtonItem)
            If PopupItem IsNot Nothing AndAlso PopupItem.SubItems.Count = 0 Then
                Dim NewPopupItem As New ButtonItem(PopupItem.Name, PopupItem.Text)
                NewPopupItem.Visible = PopupItem.Visible
                NewPopupItem.Enabled = PopupItem.Enabled
                NewPopupItem.Image = PopupItem.Image
                NewPopupItem.AutoCheckOnClick = PopupItem.AutoCheckOnClick
                NewPopupItem.AutoCollapseOnClick = PopupItem.AutoCollapseOnClick
                NewPopupItem.AutoExpand = PopupItem.AutoExpand
                NewPopupItem.AutoExpandMenuItem = PopupItem.AutoExpandMenuItem
                NewPopupItem.AutoExpandOnClick = PopupItem.AutoExpandOnClick
                NewPopupItem.BeginGroup = PopupItem.BeginGroup
                NewPopupItem.ButtonStyle = PopupItem.ButtonStyle
                NewPopupItem.Checked = PopupItem.Checked
                NewPopupItem.ColorTable = PopupItem.ColorTable
                NewPopupItem.Description = PopupItem.Description
                NewPopupItem.EnableMarkup = PopupItem.EnableMarkup
                NewPopupItem.FixedSize = PopupItem.FixedSize
                NewPopupItem.FontBold = PopupItem.FontBold
                NewPopupItem.FontItalic = PopupItem.FontItalic
                NewPopupItem.FontUnderline = PopupItem.FontUnderline
                NewPopupItem.ForeColor = PopupItem.ForeColor
                NewPopupItem.ImagePaddingHorizontal = PopupItem.ImagePaddingHorizontal
                NewPopupItem.ImagePaddingVertical = PopupItem.ImagePaddingVertical
                NewPopupItem.ImagePosition = PopupItem.ImagePosition
                NewPopupItem.KeyTips = PopupItem.KeyTips
                NewPopupItem.SplitButton = PopupItem.SplitButton
                NewPopupItem.Stretch = PopupItem.Stretch
                NewPopupItem.Style = PopupItem.Style
                NewPopupItem.Tooltip = PopupItem.Tooltip
                NewPopupItem.Text = PopupItem.Text

                NewItem = NewPopupItem
            Else
                NewItem = DirectCast(Item.Clone, BaseItem)
            End If
            ' This Tag link back to the source is what GetItem(BaseItem) searches and what
            ' Button_Click follows.
            NewItem.Tag = Item
            ' These handlers go on the source item, so later state changes there reach the copy
            ' shown in the menu.
            AddHandler Item.EnabledChanged, AddressOf ButtonItem_EnabledChanged
            AddHandler Item.VisibleChanged, AddressOf ButtonItem_VisibleChanged
            If PopupItem IsNot Nothing Then AddHandler PopupItem.CheckedChanged, AddressOf ButtonItem_CheckedChanged
            Me.SubItems.Add(NewItem)
        Next
        SetProps(OfItems, Me)
    End Sub

    ''' <summary>
    ''' Matches each source item to the copies under MenuItem by both Name and Text, then recurses
    ''' one level down.
    ''' </summary>
    Private Sub SetProps(ByVal OfItems As SubItemsCollection, ByVal MenuItem As BaseItem)
        For Each Item As BaseItem In OfItems
            Dim Done As Boolean = False
            Do
                Done = False
                For Each SubItem As BaseItem In MenuItem.SubItems
                    ' A copy with children must not close the menu when clicked, since clicking it
                    ' opens a submenu.
                    If SubItem.SubItems.Count > 0 Then SubItem.AutoCollapseOnClick = False
                    If SubItem.Name = Item.Name AndAlso SubItem.Text = Item.Text Then
                        If TypeOf Item Is IDCContextMenuItem AndAlso Not TypeOf SubItem Is IDCContextMenuItem Then
                            'Swap out the item
                            SubItem = Me.SwapItem(MenuItem.SubItems, DirectCast(Item, IDCContextMenuItem), SubItem)
                            ' Replacing an entry changes the collection being enumerated, so the
                            ' For Each is left and the scan restarts; on the next pass the clone
                            ' already implements IDCContextMenuItem, so it is not swapped again,
                            ' and Done stays False unless another entry is swapped.
                            Done = True
                            Exit For
                        ElseIf TypeOf SubItem Is ControlContainerItem Then
                            ' ControlContainerItem copies are hidden rather than wired.
                            SubItem.Visible = False 'Remove from the popup
                        Else
                            ' With a non-empty tooltip, a default-style ButtonItem shows the
                            ' tooltip as its text, and other item kinds use it only when their own
                            ' text is empty. For example, a default-style item with Text "Save"
                            ' and Tooltip "Save file" appears as "Save file".
                            If Item.Tooltip > "" Then
                                Dim ItemButtonItem = TryCast(Item, ButtonItem)
                                If ItemButtonItem IsNot Nothing Then
                                    If ItemButtonItem.ButtonStyle = eButtonStyle.Default Then SubItem.Text = Item.Tooltip
                                ElseIf Item.Text = "" Then
                                    SubItem.Text = Item.Tooltip
                                End If
                            End If
                            ' From here on, a click on the copy reaches Button_Click and a click
                            ' on the source reaches OfButton_Click.
                            SubItem.Tag = Item
                            AddHandler SubItem.Click, AddressOf Button_Click
                            AddHandler Item.Click, AddressOf OfButton_Click
                        End If
                    End If
                Next
            Loop While Done
            ' Recursion runs for every copy at this level, not only the one that matched Item; the
            ' Name and Text test at the next level decides which children are wired.
            For Each SubItem As BaseItem In MenuItem.SubItems
                If Item.SubItems.Count <> 0 Then
                    SetProps(Item.SubItems, SubItem)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The sender is the source item, so the lookup is the Tag-based search of the menu's copies;
    ''' nothing changes while the menu holds no copy of that item.
    ''' </summary>
    Private Sub ButtonItem_EnabledChanged(sender As Object, e As EventArgs)
        Dim ButtonItem As BaseItem = DirectCast(sender, BaseItem)
        Dim MenuItem As BaseItem = GetItem(sender)
        If MenuItem IsNot Nothing Then MenuItem.Enabled = ButtonItem.Enabled
    End Sub

    Private Sub ButtonItem_VisibleChanged(sender As Object, e As EventArgs)
        Dim ButtonItem As BaseItem = DirectCast(sender, BaseItem)
        Dim MenuItem As BaseItem = GetItem(sender)
        If MenuItem IsNot Nothing Then MenuItem.Visible = ButtonItem.Visible
    End Sub

    Private Sub ButtonItem_CheckedChanged(sender As Object, e As EventArgs)
        Dim ButtonItem As ButtonItem = DirectCast(sender, ButtonItem)
        Dim MenuItem As ButtonItem = GetItem(sender)
        If MenuItem IsNot Nothing Then MenuItem.Checked = ButtonItem.Checked
    End Sub

    ''' <summary>
    ''' Finds the copy whose Tag is OfItem among this menu's sub-items, searching depth first and
    ''' comparing by reference.
    ''' </summary>
    Public Function GetItem(ByVal OfItem As BaseItem) As BaseItem
        Return GetItem(OfItem, SubItems)
    End Function

    Private Function GetItem(ByVal OfItem As BaseItem, ByVal SubItems As SubItemsCollection) As BaseItem
        For Each Item As BaseItem In SubItems
            If Item.Tag Is OfItem Then Return Item
            If Item.SubItems.Count > 0 Then
                GetItem = GetItem(OfItem, Item.SubItems)
                If GetItem IsNot Nothing Then Return GetItem
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Puts a clone from the IDCContextMenuItem at the position of the plain copy, keeping the
    ''' copy's Name and Text so later Name and Text matching still finds it. DCItems records the
    ''' source, not the clone, and the replaced copy is disposed.
    ''' </summary>
    Private Function SwapItem(ByVal ToItems As SubItemsCollection, ByVal OfItem As IDCContextMenuItem, ByVal ToItem As BaseItem) As BaseItem
        Dim Index As Integer = ToItems.IndexOf(ToItem)
        ToItems.Remove(ToItem)
        SwapItem = OfItem.GetClone
        SwapItem.Name = ToItem.Name
        SwapItem.Text = ToItem.Text
        ToItems.Insert(Index, SwapItem)
        DCItems.Add(OfItem)
        ToItem.Dispose()
    End Function

    ''' <summary>
    ''' The sender is a copy, and its Tag is the source item.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As EventArgs)
        Dim Button As BaseItem = DirectCast(sender, BaseItem)
        Dim ButtonItem As BaseItem = DirectCast(Button.Tag, BaseItem)
        Dim ButtonItemSplit As ButtonItem = TryCast(ButtonItem, ButtonItem)
        If ButtonItemSplit IsNot Nothing AndAlso ButtonItemSplit.AutoExpandOnClick AndAlso ButtonItemSplit.SubItems.Count > 0 Then
            'AutoExpandOnClick caused by double expand item
        Else
            ' For any other item the whole menu closes first, and a copy with a submenu also has
            ' its own popup closed and collapsed.
            Me.HideMenu()
            Dim ButtonSplit As ButtonItem = TryCast(sender, ButtonItem)
            If Button.SubItems.Count > 0 AndAlso ButtonSplit IsNot Nothing Then
                ButtonSplit.ClosePopup()
                ButtonSplit.Expanded = False
            End If
        End If
        ' OnItemClick wraps the forwarded click so that OfButton_Click, the source's Click
        ' handler, does not close the popup a second time.
        OnItemClick = True
        ButtonItem.RaiseClick()
        OnItemClick = False
    End Sub

    ''' <summary>
    ''' Reached whenever a source item is clicked; a click that did not come from this menu still
    ''' closes the popup.
    ''' </summary>
    Private Sub OfButton_Click(sender As Object, e As EventArgs)
        If Not OnItemClick Then Me.ClosePopup()
    End Sub

    ''' <summary>
    ''' A right-button release opens the menu over whichever watched control raised the event.
    ''' </summary>
    Private Sub ParentControl_MouseUp(sender As Object, e As MouseEventArgs) Handles ParentControl.MouseUp
        If e.Button = MouseButtons.Right Then
            Me.ShowMenu(DirectCast(sender, Global.System.Windows.Forms.Control))
        End If
    End Sub

    ''' <summary>
    ''' Any click on the control closes an open menu.
    ''' </summary>
    Private Sub ParentControl_MouseClick(sender As Object, e As MouseEventArgs) Handles ParentControl.MouseClick
        If Me.Expanded Then Me.HideMenu()
    End Sub

    Private Sub ParentControl_MouseLeave(sender As Object, e As EventArgs) Handles ParentControl.MouseLeave
    End Sub

    Public Sub ShowMenu()
        ShowMenu(ParentControl)
    End Sub

    ''' <summary>
    ''' BeforeShow can cancel; otherwise the items are rebuilt from the Bar's current state and
    ''' popped up at the pointer position in screen coordinates.
    ''' </summary>
    Private Sub ShowMenu(ByVal Control As Global.System.Windows.Forms.Control)
        If IsHidden Then Exit Sub
        Dim e As New ControlBeforeEventArgs(Control)
        RaiseEvent BeforeShow(Me, e)
        If e.Cancel Then Exit Sub
        IsExpanded = True
        ' BeforeShow is raised before this rebuild, so changes its handlers make to the Bar appear
        ' in the menu.
        CreateItems(Me.Bar.Items)
        Dim Location As Point = Global.System.Windows.Forms.Control.MousePosition
        MyBase.Popup(Location)
        RaiseEvent AfterShow(Me, e)
    End Sub

    ''' <summary>
    ''' A cancel in BeforeHide leaves the menu open and IsExpanded True.
    ''' </summary>
    Public Sub HideMenu()
        If Not IsExpanded Then Exit Sub
        Dim e As New BeforeEventArgs()
        RaiseEvent BeforeHide(Me, e)
        If e.Cancel Then Exit Sub
        IsExpanded = False
        ' Copies are dropped before the popup closes, so the menu stays empty until the next
        ' ShowMenu.
        Me.Clear()
        MyBase.ClosePopup()
        RaiseEvent AfterHide(Me, New EventArgs())
    End Sub

    Public Event BeforeShow(ByVal sender As Object, ByVal e As ControlBeforeEventArgs)
    Public Event AfterShow(ByVal sender As Object, ByVal e As ControlEventArgs)
    Public Event BeforeHide(ByVal sender As Object, ByVal e As BeforeEventArgs)
    Public Event AfterHide(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Keeps the ancestor chain current when the control is moved. Assigning the WithEvents field
    ''' moves the Handles wiring with it, but only this level is updated; the levels above keep
    ''' their old values until their own ParentChanged fires.
    ''' </summary>
    Private Sub ParentControl_ParentChanged(sender As Object, e As EventArgs) Handles ParentControl.ParentChanged
        Me.ParentControlParent = Me.ParentControl.Parent
    End Sub

    Private Sub ParentControlParent_ParentChanged(sender As Object, e As EventArgs) Handles ParentControlParent.ParentChanged
        Me.ParentControlParentParent = Me.ParentControlParent.Parent
    End Sub

    Private Sub ParentControlParentParent_ParentChanged(sender As Object, e As EventArgs) Handles ParentControlParentParent.ParentChanged
        Me.ParentControlParentParentParent = Me.ParentControlParentParent.Parent
    End Sub

    ''' <summary>
    ''' Entering a surrounding container means the pointer has left the control, so an open menu is
    ''' hidden.
    ''' </summary>
    Private Sub ParentControlParent_MouseEnter(sender As Object, e As EventArgs) Handles ParentControlParent.MouseEnter, ParentControlParentParent.MouseEnter, ParentControlParentParentParent.MouseEnter
        If Me.Expanded Then Me.HideMenu()
    End Sub
End Class

''' <summary>
''' Swapped-in menu items waiting for cleanup; Quit calls each item's Quit and then empties the
''' list, so each item is told once per Clear.
''' </summary>
Public Class DCContextMenuItems
    Inherits List(Of IDCContextMenuItem)

    Friend Sub Quit()
        For Each Item As IDCContextMenuItem In Me
            Item.Quit()
        Next
        Me.Clear()
    End Sub
End Class

''' <summary>
''' Event data carrying one item, which cannot be replaced after construction.
''' </summary>
Public Class BaseItemEventArgs
    Inherits EventArgs

    Public ReadOnly BaseItem As BaseItem

    Sub New(ByVal BaseItem As BaseItem)
        MyBase.New
        Me.BaseItem = BaseItem
    End Sub
End Class

''' <summary>
''' Adds a writable Cancel flag that a handler can set; it starts as False.
''' </summary>
Public Class BaseItemBeforeEventArgs
    Inherits BaseItemEventArgs

    Public Cancel As Boolean

    Sub New(ByVal BaseItem As BaseItem)
        MyBase.New(BaseItem)
    End Sub
End Class
End Namespace
