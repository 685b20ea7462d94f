' Builds a context menu that mirrors a template ToolStripItemCollection, such as a toolbar's
' items, and keeps the copy in step with it. From clears the menu, stores the template and calls
' AddOn, which recursively turns each supported template item into a ToolStripMenuItem whose Tag
' points back to its source. DoProps then walks both trees, pairing items by that Tag, and copies
' enabled, visible, checked and other state. Each opening resyncs through DoProps before raising
' the cancellable BeforeOpen event, and clicking a copy calls PerformClick on its source so the
' template's own handlers run.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Namespace Menu
    Public Class ContextMenuStrip
        Inherits System.Windows.Forms.ContextMenuStrip

        ''' <summary>
        ''' When True, OnOpening cancels every attempt to open the menu, before any resync or
        ''' BeforeOpen event.
        ''' </summary>
        Public IsHidden As Boolean
        ''' <summary>
        ''' Template collection stored by From; while it is set, each opening resyncs the copies
        ''' from it.
        ''' </summary>
        Private FromToolStripItems As ToolStripItemCollection

        ''' <summary>
        ''' When True, a copy takes its caption from the source's ToolTipText whenever that is
        ''' non-empty, and SetProps stops overwriting the caption from the source's Text.
        ''' </summary>
        Public IsTextFromTipText As Boolean

        ''' <summary>
        ''' Passing a container lets it dispose the menu along with its other components.
        ''' </summary>
        Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
        ''' <summary> 建立 ContextMenuStrip 控制項 </summary>
        ''' <param name="ToolStripItems">指定為範本的 ToolStripItemCollection</param>
        ''' <remarks>複製範本的內容及狀態</remarks>
        Sub New(ByVal ToolStripItems As ToolStripItemCollection)
            From(ToolStripItems)
        End Sub

        ''' <summary>
        ''' The flag is set before From runs, because AddOn and SetProps read it while building
        ''' captions.
        ''' </summary>
        Sub New(ByVal ToolStripItems As ToolStripItemCollection, ByVal IsTextFromTipText As Boolean)
            Me.IsTextFromTipText = IsTextFromTipText
            From(ToolStripItems)
        End Sub


        Sub New()

        End Sub

        ''' <summary>
        ''' Searches only top-level Items by Name, so nested drop-down copies are not visited. When
        ''' nothing matches, the Function falls through to its default False.
        ''' </summary>
        Public Overloads Function Contains(ByVal Name As String) As Boolean
            For Each TI As ToolStripItem In Items
                If TI.Name = Name Then Return True
            Next

        End Function
        ''' <summary>
        ''' Returns the first top-level item whose Name matches, or Nothing; as with Contains,
        ''' submenus are not searched.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As ToolStripItem
            Get
                For Each TI As ToolStripItem In Items
                    If TI.Name = Name Then Return TI
                Next
                Return Nothing
            End Get
        End Property

        Protected Overloads Overrides Sub OnOpening(ByVal e As CancelEventArgs)
            If IsHidden = False Then
                ' Resyncing first lets BeforeOpen handlers see the template's current Enabled,
                ' Checked and Visible values and still adjust them.
                If FromToolStripItems IsNot Nothing Then DoProps()
                Dim M As ContextMenuBeforeEventArgs = New ContextMenuBeforeEventArgs(Me)
                RaiseEvent BeforeOpen(Me, M)
                ' A cancelled BeforeOpen skips MyBase.OnOpening, so the ordinary Opening event is
                ' not raised either.
                If M.Cancel = False Then
                    MyBase.OnOpening(e)
                Else
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        End Sub
        Protected Overloads Overrides Sub OnOpened(ByVal e As EventArgs)
            MyBase.OnOpened(e)
            RaiseEvent AfterOpen(Me, New ContextMenuEventArgs(Me))
        End Sub

        ''' <summary> 複製 ToolStripItems </summary>
        ''' <param name="ToolStripItems">要複製的 ToolStripItems</param>
        ''' <remarks>複製範本的內容及狀態</remarks>
        Public Overloads Function From(ByVal ToolStripItems As ToolStripItemCollection) As ContextMenuStrip
            ' Clearing first makes a repeated From replace the menu rather than append to it.
            Items.Clear()
            FromToolStripItems = ToolStripItems
            AddOn(Items, ToolStripItems)
            ' DoProps right after AddOn copies the full state set, since AddOn itself only sets
            ' text, image, shortcut data, Name and Tag.
            DoProps()
            Return Me
        End Function

        Private Sub AddOn(ByVal NewItems As ToolStripItemCollection, ByVal OldItems As ToolStripItemCollection)
            For Each TI As ToolStripItem In OldItems
                ' The enum converts to Boolean, so only items whose DisplayStyle is None (zero)
                ' are skipped, along with their children.
                If TI.DisplayStyle Then
                    Dim Text As String = TI.Text
                    ' Example: a toolbar button with empty Text and ToolTipText "Save" gets the
                    ' caption "Save"; with IsTextFromTipText True, the tooltip wins even when Text
                    ' is set.
                    If Text = "" OrElse (IsTextFromTipText And TI.ToolTipText > "") Then Text = TI.ToolTipText
                    Dim M As ToolStripItem = Nothing
                    ' Types not matched below, such as labels or text boxes, leave M as Nothing
                    ' and add nothing.
                    If TypeOf TI Is ToolStripSeparator Then
                        Dim TV As New ToolStripSeparator()
                        TV.Visible = TI.Visible
                        NewItems.Add(TV)
                    ElseIf TypeOf TI Is ToolStripSplitButton Then
                        Dim MB As ToolStripSplitButton = CType(TI, ToolStripSplitButton)
                        Dim MI As New ToolStripMenuItem(Text, TI.Image)
                        NewItems.Add(MI)
                        M = MI
                        ' Recursion makes the split button's drop-down items a submenu of the new
                        ' menu item; drop-down buttons below are handled the same way.
                        AddOn(MI.DropDownItems, MB.DropDownItems)
                    ElseIf TypeOf TI Is ToolStripMenuItem Then
                        Dim MI As ToolStripMenuItem = NewItems.Add(Text, TI.Image)
                        Dim TMI As ToolStripMenuItem = CType(TI, ToolStripMenuItem)
                        MI.ShortcutKeyDisplayString = TMI.ShortcutKeyDisplayString
                        MI.ShortcutKeys = TMI.ShortcutKeys
                        MI.ShowShortcutKeys = TMI.ShowShortcutKeys
                        M = MI
                    ElseIf TypeOf TI Is ToolStripButton Then
                        ' Add(text, image) creates the owner's default item, and the cast needs
                        ' that item to be a ToolStripMenuItem.
                        M = CType(NewItems.Add(Text, TI.Image), ToolStripMenuItem)
                    ElseIf TypeOf TI Is ToolStripDropDownButton Then
                        Dim MB As ToolStripDropDownButton = CType(TI, ToolStripDropDownButton)
                        Dim M1 As New ToolStripMenuItem(Text, TI.Image)
                        NewItems.Add(M1)
                        M = M1
                        AddOn(M1.DropDownItems, MB.DropDownItems)
                    End If
                    ' Tag ties the copy to its source: DoProps matches pairs by it and Item_Click
                    ' forwards clicks through it. Name lets Contains, Item and SetText find copies
                    ' by the source's name.
                    If M IsNot Nothing Then
                        M.Name = TI.Name
                        M.Tag = TI
                        AddHandler M.Click, AddressOf Item_Click
                    End If
                End If

            Next
        End Sub

        ''' <summary> ToolStripItems 的狀態是否與原來一致 </summary>
        Public Sub SetStates()
            ' Needs From to have been called first, since DoProps iterates the stored template;
            ' call it after changing the template when the menu is not about to open.
            DoProps()
        End Sub
        ''' <summary> ToolStripItems 的狀態是否與原來一致 </summary>
        Private Sub SetStates(ByVal OfItems As ToolStripItemCollection, ByVal ToItems As ToolStripItemCollection)

            DoProps(OfItems, ToItems)
        End Sub
        Private Sub DoProps()
            DoProps(FromToolStripItems, Items)
        End Sub
        ''' <summary>
        ''' Pairs each template item with the copy whose Tag is that same object (reference
        ''' equality), stopping at the first match. Template items that AddOn skipped find no copy
        ''' and are ignored. The work at each level grows with the product of the two collection
        ''' sizes.
        ''' </summary>
        Private Sub DoProps(ByVal OldItems As ToolStripItemCollection, ByVal NewItems As ToolStripItemCollection)
            For Each TI As ToolStripItem In OldItems
                For Each TI2 As ToolStripItem In NewItems
                    If TI2.Tag Is TI Then
                        SetProps(TI, TI2)
                        ' Container types recurse into their drop-downs, while buttons and menu
                        ' items copy Checked and CheckState instead.
                        If TypeOf TI Is ToolStripSplitButton Then
                            Dim TSB As ToolStripSplitButton = CType(TI, ToolStripSplitButton)
                            Dim TMI As ToolStripMenuItem = CType(TI2, ToolStripMenuItem)
                            DoProps(TSB.DropDownItems, TMI.DropDownItems)
                        ElseIf TypeOf TI Is ToolStripButton Then
                            Dim TSB As ToolStripButton = CType(TI, ToolStripButton)
                            Dim TMI As ToolStripMenuItem = CType(TI2, ToolStripMenuItem)
                            TMI.Checked = TSB.Checked
                            TMI.CheckState = TSB.CheckState
                        ElseIf TypeOf TI Is ToolStripMenuItem Then
                            Dim TSB As ToolStripMenuItem = CType(TI, ToolStripMenuItem)
                            Dim TMI As ToolStripMenuItem = CType(TI2, ToolStripMenuItem)
                            TMI.Checked = TSB.Checked
                            TMI.CheckState = TSB.CheckState
                        ElseIf TypeOf TI Is ToolStripDropDownButton Then
                            Dim TSB As ToolStripDropDownButton = CType(TI, ToolStripDropDownButton)
                            Dim TMI As ToolStripMenuItem = CType(TI2, ToolStripMenuItem)
                            DoProps(TSB.DropDownItems, TMI.DropDownItems)
                        ElseIf TypeOf TI Is ToolStripSeparator Then
                            TI2.Visible = TI.Visible
                        End If
                        Exit For
                    End If
                Next
            Next
        End Sub
        Private Sub SetProps(ByVal OldItem As ToolStripItem, ByVal NewItem As ToolStripItem)
            ' DisplayStyle is forced to ImageAndText so a source that shows only an image still
            ' shows its caption in the menu.
            NewItem.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            NewItem.Enabled = OldItem.Enabled
            NewItem.Visible = OldItem.Visible
            NewItem.Alignment = OldItem.Alignment
            NewItem.AutoSize = OldItem.AutoSize
            NewItem.AutoToolTip = OldItem.AutoToolTip
            NewItem.Available = OldItem.Available
            NewItem.DoubleClickEnabled = OldItem.DoubleClickEnabled
            NewItem.Font = OldItem.Font
            NewItem.ForeColor = OldItem.ForeColor
            NewItem.ImageAlign = OldItem.ImageAlign
            NewItem.ImageKey = OldItem.ImageKey
            NewItem.ImageScaling = OldItem.ImageScaling
            NewItem.Name = OldItem.Name
            NewItem.Overflow = OldItem.Overflow
            NewItem.TextAlign = OldItem.TextAlign
            NewItem.TextDirection = OldItem.TextDirection
            NewItem.ToolTipText = OldItem.ToolTipText

            NewItem.Image = OldItem.Image
            NewItem.Tag = OldItem
            ' The caption is refreshed only when IsTextFromTipText is False and the source Text is
            ' non-empty, so a caption taken from ToolTipText or set through SetText survives in
            ' the other cases.
            If IsTextFromTipText = False AndAlso OldItem.Text > "" Then NewItem.Text = OldItem.Text
        End Sub
        Private Sub Item_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Tag is read late-bound; a copy's Tag holds its source, and PerformClick raises the
            ' source's Click so the existing toolbar handlers run.
            Dim TI As ToolStripItem = sender.tag
            If TI IsNot Nothing Then TI.PerformClick()
        End Sub
        Private Sub Item_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)

        End Sub
        Private Sub Item_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf sender.tag Is ToolStripDropDownButton Then
                Dim TI As ToolStripDropDownButton = sender.tag
                If TI IsNot Nothing Then TI.ShowDropDown()
            End If

        End Sub

        ''' <summary> 由 ToolStripItem 找到要修改標題的 ToolStripItem，並修改 </summary>
        ''' <param name="Item">未修改標題的 ToolStripItem</param>
        ''' <param name="Text">標題文字</param>
        Public Sub SetText(ByVal Item As ToolStripItem, ByVal Text As String)
            ' Matches top-level copies by Name, so the template item itself can be passed. On the
            ' next opening, SetProps overwrites this text when IsTextFromTipText is False and the
            ' source Text is non-empty.
            For Each TI As ToolStripItem In Items
                If TI.Name = Item.Name Then
                    TI.Text = Text
                    Return
                End If
            Next
        End Sub
        Public Sub ShowAtPoint(ByVal Control As System.Windows.Forms.Control)
            ' Cursor.Position is in screen coordinates, while Show(Control, Point) expects a point
            ' relative to the control; the conversion therefore opens the menu at the mouse.
            Dim P As Point = Control.PointToClient(Cursor.Position)
            Me.Show(Control, P)
        End Sub
        ''' <summary>
        ''' Raised from OnOpening after the resync; a handler sets e.Cancel to keep the menu closed.
        ''' </summary>
        Public Event BeforeOpen(ByVal sender As Object, ByVal e As ContextMenuBeforeEventArgs)
        ''' <summary>
        ''' Raised after the base OnOpened, once the menu is showing.
        ''' </summary>
        Public Event AfterOpen(ByVal sender As Object, ByVal e As ContextMenuEventArgs)
    End Class
    Public Class ContextMenuEventArgs
        Inherits EventArgs
        Public ReadOnly MenuStrip As System.Windows.Forms.ContextMenuStrip
        Sub New(ByVal MenuStrip As System.Windows.Forms.ContextMenuStrip)
            Me.MenuStrip = MenuStrip
        End Sub
    End Class
    Public Class ContextMenuBeforeEventArgs
        Inherits ContextMenuEventArgs
        ''' <summary>
        ''' Set by a BeforeOpen handler; OnOpening then cancels the opening.
        ''' </summary>
        Public Cancel As Boolean
        Sub New(ByVal MenuStrip As System.Windows.Forms.ContextMenuStrip)
            MyBase.New(MenuStrip)
        End Sub
    End Class
End Namespace
