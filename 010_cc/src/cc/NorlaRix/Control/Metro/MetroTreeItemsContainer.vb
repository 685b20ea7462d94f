' Shows one level of a tree of ITreeItem objects as Metro tiles inside a DotNetBar ItemPanel, lets
' the user select tiles and drill into their children, and raises cancellable before/after events
' around each change. Fill binds the editor and its panel, SetData loads the root level, and
' clicks, the Navigate methods and the selection properties then move between levels. The current
' depth lives in mSelectedLevel. SubTreeItems maps each depth above zero to the parent whose
' children are shown, and SubScrollPos keeps the scroll offset to restore on the way back up.
' Selection is tracked twice: mSelectedItem is the checked tile, while mOldSelectedItem is what
' AfterSelectItem last reported, so that event fires only on a real change.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro

Imports cc.NorlaRix.Build
Imports cc.NorlaRix.Cln
Imports cc.NorlaRix

Namespace cc.NorlaRix.Control.Metro
''' <summary>
''' Item container that rebuilds its SubItems from the tree each time the level changes, so the
''' tiles in SubItems are always those of the current level only.
''' </summary>
Public Class MetroTreeItemsContainer
    Inherits ItemContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chains to the parameterless constructor so InitializeComponent runs, then registers with
        ' the designer container so the container disposes this component.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
    End Sub

    Private mOnSet As Boolean
    Private mOnSetCallerId As String

    Private Property OnSet(ByVal CallerId As String) As Boolean
        Get
            Return mOnSet
        End Get
        Set(ByVal value As Boolean)
            If mOnSetCallerId = String.Empty OrElse mOnSetCallerId = CallerId Then
                mOnSet = value
                If Not value Then
                    mOnSetCallerId = String.Empty
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Must be called before any click, navigation or scroll method, because those use Editor and
    ''' ItemPanel without checking for Nothing.
    ''' </summary>
    Public Sub Fill(ByVal Editor As MetroTreeItemsEditor)
        OnSet("Fill") = True
        Me.Editor = Editor
        Me.ItemPanel = Editor.ItemPanel1
        OnSet("Fill") = False
    End Sub

    Private WithEvents Editor As MetroTreeItemsEditor

    Private WithEvents ItemPanel As DevComponents.DotNetBar.ItemPanel

    ''' <summary>
    ''' Resets data, tiles, selection and level state without raising BeforeLevelChange; listeners
    ''' only see AfterLevelChange if the level was above zero, plus a deselection if something was
    ''' selected.
    ''' </summary>
    Public Sub Clear()
        OnSet("Clear") = True
        ' Runs first, while mOldSelectedItem is still set, so the old tile gets its default color
        ' back and listeners learn the selection is gone.
        If mOldSelectedItem IsNot Nothing Then
            DoAfterSelectItem(New MetroTreeItemsEditorItemEventArgs(Nothing))
        End If
        Me.TreeItems = Nothing
        mSelectedItem = Nothing
        mLastClickedItem = Nothing
        Me.SubItems.Clear()
        ' Sets the level back to 0 and raises AfterLevelChange only when the old level was not
        ' already 0.
        DoAfterLevelChange(0)
        SubTreeItems.Clear()
        SubScrollPos.Clear()
        ' Assigning Nothing to the enum gives its zero value.
        TileColor = Nothing
        OnSet("Clear") = False
    End Sub

    ''' <summary>
    ''' Cancellable through BeforeClearSelection; returns to the root level, unchecks the tile and
    ''' reports an empty selection.
    ''' </summary>
    Public Sub ClearSelection()
        Dim Args As New BeforeEventArgs
        DoBeforeClearSelection(Args)
        If Not Args.Cancel Then
            ' NavigateTo can itself be cancelled by a BeforeLevelChange handler, in which case the
            ' level stays but the selection is still cleared.
            NavigateTo(0)
            UnSelectItem()
            DoAfterSelectItem(New MetroTreeItemsEditorItemEventArgs(Nothing))
            DoAfterClearSelection(Args)
        End If
    End Sub

    Public Sub ResetData()
        ResetData(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the shown level from the current TreeItems and can optionally reselect by name.
    ''' </summary>
    Public Sub ResetData(ByVal KeepSelection As Boolean)
        ' Captured before the rebuild, since SetData clears the selection.
        Dim PrevSelName As String = Me.SelectedName
        If TreeItems Is Nothing Then
            Clear()
        Else
            SetData(Me.TreeItems)
        End If
        If KeepSelection Then
            ' Goes through SelectedName, which searches the whole tree and may navigate down to
            ' the level that holds the item.
            Me.SelectedName = PrevSelName
        End If
    End Sub

    ''' <summary>
    ''' Clear must come before the assignment, because Clear sets TreeItems to Nothing.
    ''' </summary>
    Public Sub SetData(ByVal TreeItems As ITreeItems)
        OnSet("SetData") = True
        Clear()
        Me.TreeItems = TreeItems
        ' Loads the root level with the scroll position at the origin.
        Me.SetDataFirstLevel(TreeItems, New Point(0))
        OnSet("SetData") = False
    End Sub

    ''' <summary>
    ''' Requires a non-null TreeItems; it fills the tiles by iterating it, and the debug assertion
    ''' flags Nothing.
    ''' </summary>
    Public Sub SetDataFirstLevel(ByVal TreeItems As ITreeItems, ByVal Position As Point)
        OnSet("SetFData") = True
#If DEBUG Then
        Debug.Assert(TreeItems IsNot Nothing)
#End If
        UnSelectItem()
        Me.SubItems.Clear()
        SubTreeItems.Clear()
        SubScrollPos.Clear()
        ' Forces the level to 0; this raises AfterLevelChange only if the level was not already 0.
        DoAfterLevelChange(0)
        ' Every rebuilt level starts tile coloring again from DefaultTileColor.
        TileColor = DefaultTileColor
        For Each TreeItem As ITreeItem In TreeItems
            AddTreeItem(TreeItem, False)
        Next
        SetScrollPosition(Position)
        OnSet("SetFData") = False
    End Sub

    ''' <summary>
    ''' Shows the children of SubTreeItem at the current mSelectedLevel; callers must increment or
    ''' set mSelectedLevel first.
    ''' </summary>
    Private Sub SetDataSubLevel(ByVal SubTreeItem As ITreeItem, ByVal Position As Point, ByVal IsAddItems As Boolean)
        OnSet("SetSData") = True
#If DEBUG Then
        Debug.Assert(SubTreeItem IsNot Nothing)
#End If
        UnSelectItem()
        ' Remembers which parent this level shows, so NavigateUp and NavigateTo can rebuild it
        ' later.
        SubTreeItems(mSelectedLevel) = SubTreeItem
        Me.SubItems.Clear()
        TileColor = DefaultTileColor
        ' False when SelectTreeItem passes through an intermediate level; the level is recorded
        ' but its tiles stay empty.
        If IsAddItems Then
            For Each TreeItem As ITreeItem In SubTreeItem.SubItems
                AddTreeItem(TreeItem, False)
            Next
        End If
        SetScrollPosition(Position)
        OnSet("SetSData") = False
    End Sub

    ''' <summary>
    ''' Clears all data and selection before disposing the component.
    ''' </summary>
    Public Sub Quit()
        Clear()
        MyBase.Dispose()
    End Sub

    Private mTreeItems As ITreeItems

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property TreeItems() As ITreeItems
        Get
            Return mTreeItems
        End Get
        Set(ByVal value As ITreeItems)
            mTreeItems = value
        End Set
    End Property

    ''' <summary>
    ''' Current depth: 0 is the root level, and each drill-down adds 1.
    ''' </summary>
    Private mSelectedLevel As Integer

    Public ReadOnly Property SelectedLevel() As Integer
        Get
            Return mSelectedLevel

        End Get
    End Property

    ''' <summary>
    ''' Nothing at level 0, since SubTreeItems only gets entries for levels above 0.
    ''' </summary>
    Public ReadOnly Property ParentLevelTreeItem() As ITreeItem
        Get
            Return SubTreeItems(mSelectedLevel)
        End Get
    End Property

    ''' <summary>
    ''' Set by clicks, by NavigateDown (to the selected tile) and by SelectTreeItem, which builds a
    ''' new tile for each parent it passes through.
    ''' </summary>
    Private mLastClickedItem As MetroTreeItemsEditorItem

    Public ReadOnly Property LastClickedItem() As MetroTreeItemsEditorItem
        Get
            Return mLastClickedItem
        End Get
    End Property

    Public ReadOnly Property HasSelectedItem() As Boolean
        Get
            Return SelectedItem IsNot Nothing
        End Get
    End Property
    Private mSelectedItem As MetroTreeItemsEditorItem

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)> _
    Public Property SelectedItem() As MetroTreeItemsEditorItem
        Get
            Return mSelectedItem
        End Get
        Set(ByVal value As MetroTreeItemsEditorItem)
            OnSet("Sel1") = True
            If value Is Nothing Then
                UnSelectItem()
            Else
                SelectItem(value)
            End If
            OnSet("Sel1") = False
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)> _
    Public Property SelectedTreeItem() As ITreeItem
        Get
            If SelectedItem Is Nothing Then
                Return Nothing
            Else
                Return SelectedItem.TreeItem
            End If
        End Get
        Set(ByVal value As ITreeItem)
            OnSet("Sel2") = True
            If value Is Nothing Then
                UnSelectItem()
            Else
                SelectTreeItem(value, True)
            End If
            OnSet("Sel2") = False
        End Set
    End Property

    ''' <summary>
    ''' The getter returns an empty string when nothing is selected; the setter looks the name up
    ''' anywhere in the tree, not only in the shown level.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)> _
    Public Property SelectedName() As String
        Get
            Dim TreeItem As ITreeItem = SelectedTreeItem
            If TreeItem Is Nothing Then
                Return String.Empty
            Else
                Return TreeItem.Name
            End If
        End Get
        Set(ByVal value As String)
            OnSet("Sel3") = True
            ' An empty name clears the selection.
            If value = String.Empty Then
                SelectedTreeItem = Nothing
            ElseIf TreeItems IsNot Nothing Then
                ' If the lookup yields Nothing, the SelectedTreeItem setter clears the selection.
                SelectedTreeItem = TreeItems.GetItemInTree(value)
            End If
            OnSet("Sel3") = False
        End Set
    End Property

    ''' <summary>
    ''' Selects Value, first among the shown tiles by Name, otherwise by navigating to the level
    ''' that holds it; IsFirstEnter stops the recursion after one navigation.
    ''' </summary>
    Private Sub SelectTreeItem(ByVal Value As ITreeItem, ByVal IsFirstEnter As Boolean)
        'First verify if the item is in level
        For Each cItem As MetroTileItem In Me.SubItems
            ' Tiles are matched by Name, not by reference; if the matching tile is not a
            ' MetroTreeItemsEditorItem, TryCast gives Nothing and the selection is cleared.
            If cItem.Name = Value.Name Then
                OnSet("Sel4") = True
                SelectedItem = TryCast(cItem, MetroTreeItemsEditorItem)
                OnSet("Sel4") = False
                Exit Sub
            End If
        Next

        OnSet("Sel4") = True
        'We donot find the tree item in level so we search the item in the tree itslef
        If TreeItems IsNot Nothing AndAlso IsFirstEnter Then
            'Need to search and select the parent
            Dim treeItem As ITreeItem = TreeItems.GetItemInTree(Value)
            ' Nothing found in the tree means nothing is selected and the level is left as it is.
            If treeItem IsNot Nothing Then
                Dim itemDeepness As Integer
                'The item is found in the tree so we need to see if we already are in the good level
                Dim parentItems As New List(Of ITreeItem)
                ' Walks up the parents so parentItems ends up ordered root first and itemDeepness
                ' equals the item's depth. For example, item C under B under A gives [A, B] and
                ' depth 2.
                Dim parentItem As ITreeItem = treeItem.ParentItem
                While parentItem IsNot Nothing
                    itemDeepness += 1
                    parentItems.Insert(0, parentItem)
                    parentItem = parentItem.ParentItem
                End While
                ' At or below the item's depth the shown parents may be the wrong branch, so the
                ' view restarts at the root; the next check then sees mSelectedLevel as 0 if
                ' NavigateTo was not cancelled.
                If itemDeepness <= mSelectedLevel Then
                    'The item is not shown in this level so we go back to the first level
                    NavigateTo(0)
                End If
                ' From level 0 with depth 2, n runs 0 and 1: A is entered without tiles, then B is
                ' entered with its children, leaving the item among the tiles.
                If itemDeepness >= mSelectedLevel Then
                    'We have parents but these are not in the level so we need to change level
                    For n As Integer = mSelectedLevel To itemDeepness - 1
                        parentItem = parentItems(n)
                        mLastClickedItem = New MetroTreeItemsEditorItem(Me, parentItem)
                        Dim levelbeforeeventargs As New MetroTreeItemsContainerLevelBeforeEventArgs(mSelectedLevel, mSelectedLevel + 1)
                        RaiseEvent BeforeLevelChange(Me, levelbeforeeventargs)
                        If Not levelbeforeeventargs.Cancel Then
                            mSelectedLevel += 1
                            ' Stores the scroll offset of the level being left under the new
                            ' level's key; NavigateUp reads it back from that key.
                            SubScrollPos(mSelectedLevel) = Me.ItemPanel.AutoScrollPosition
                            ' Only the last step (n = itemDeepness - 1) fills tiles; the earlier
                            ' steps only record their parent.
                            Me.SetDataSubLevel(parentItem, New Point(0), n = itemDeepness - 1)
                            DoAfterLevelChange(levelbeforeeventargs)
                        End If
                    Next
                    'Now we recall this procedure that should found the item     
                    SelectTreeItem(Value, False)
                End If
            End If
        End If
        OnSet("Sel4") = False
    End Sub

    ''' <summary>
    ''' Returns the first shown tile whose Name matches the tree item's Name, or Nothing if there is
    ''' none or it is not a MetroTreeItemsEditorItem.
    ''' </summary>
    Private Function GetItemInLevel(ByVal TreeItem As ITreeItem) As MetroTreeItemsEditorItem
        For Each cItem As MetroTileItem In Me.SubItems
            If cItem.Name = TreeItem.Name Then
                Return TryCast(cItem, MetroTreeItemsEditorItem)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same name match as GetItemInLevel but returns the wrapped tree item.
    ''' </summary>
    Private Function GetTreeItemInLevel(ByVal Item As MetroTreeItemsEditorItem) As ITreeItem
        For Each cItem As MetroTileItem In Me.SubItems
            If cItem.Name = Item.Name Then
                If TypeOf cItem Is MetroTreeItemsEditorItem Then
                    Return TryCast(cItem, MetroTreeItemsEditorItem).TreeItem
                End If
                ' Stops at the first name match even when that tile is not an editor item, so
                ' later tiles with the same name are never checked.
                Exit For
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Public entry that adds a tile to the shown level only; it does not put the item into
    ''' TreeItems.
    ''' </summary>
    Public Sub AddTreeItem(ByVal TreeItem As ITreeItem)
        AddTreeItem(TreeItem, True)
    End Sub

    '================================================================================================   
    '!!IMPORTANT:: Only following procedures can assign, remove or update an item from the data source
    '================================================================================================
    Private Sub AddTreeItem(ByVal TreeItem As ITreeItem, ByVal IsFromOutside As Boolean)
        ' Two nested cancellable stages: BeforeAddTreeItem for the data item, then BeforeAddItem
        ' for the tile. The after-events run in reverse order, tile first and data item second.
        OnSet("Add") = True
        Dim e2 As New NorlaRix.Build.TreeItemBeforeEventArgs(TreeItem)
        DoBeforeAddTreeItem(e2)
        If Not e2.Cancel Then
            ' The tile takes the current TileColor, so with alternating colors each new tile gets
            ' the color after the previous one.
            Dim e1 As New MetroTreeItemsEditorItemBeforeEventArgs(New MetroTreeItemsEditorItem(Me, TreeItem, TileColor))
            DoBeforeAddItem(e1)
            If Not e1.Cancel Then
                ' Adds e1.Item, so a BeforeAddItem handler can replace the tile that gets added.
                Me.SubItems.Add(e1.Item)
                If IsAlternateColors Then
                    IncreaseTileColor()
                End If
                DoAfterAddItem(e1)
                DoAfterAddTreeItem(e2)
            End If
        End If
        OnSet("Add") = False
    End Sub

    ''' <summary>
    ''' Only affects a tile in the shown level; tree items at other levels are ignored.
    ''' </summary>
    Public Sub UpdateTreeItem(ByVal TreeItem As ITreeItem)
        OnSet("Upd") = True
        Dim Item As MetroTreeItemsEditorItem = GetItemInLevel(TreeItem)
        If Item IsNot Nothing Then
            Dim e2 As New NorlaRix.Build.TreeItemBeforeEventArgs(TreeItem)
            DoBeforeAssignTreeItem(e2)
            If Not e2.Cancel Then
                Item.Update(TreeItem)
                DoAfterAssignTreeItem(e2)
            End If
        End If
        OnSet("Upd") = False
    End Sub

    ''' <summary>
    ''' Removes the tile from the shown level only, and only if a tile with the same name is shown.
    ''' </summary>
    Public Sub RemoveTreeItem(ByVal TreeItem As ITreeItem)
        OnSet("Rem") = True
        Dim Item As MetroTreeItemsEditorItem = GetItemInLevel(TreeItem)
        If Item IsNot Nothing Then
            Dim e2 As New NorlaRix.Build.TreeItemBeforeEventArgs(TreeItem)
            DoBeforeRemoveTreeItem(e2)
            If Not e2.Cancel Then
                ' BeforeRemoveItem and AfterRemoveItem receive a newly built tile wrapping
                ' TreeItem, not the tile that is removed from SubItems.
                Dim e1 As New MetroTreeItemsEditorItemBeforeEventArgs(New MetroTreeItemsEditorItem(Me, TreeItem, TileColor))
                DoBeforeRemoveItem(e1)
                If Not e1.Cancel Then
                    ' Deselects first so mSelectedItem never points to a tile that is no longer in
                    ' SubItems.
                    If mSelectedItem Is Item Then
                        SelectedItem = Nothing
                    End If
                    Me.SubItems.Remove(Item)
                    DoAfterRemoveItem(e1)
                    DoAfterRemoveTreeItem(e2)
                End If
            End If
        End If
        OnSet("Rem") = False
    End Sub

    Public Event BeforeAddItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)
    ''' <summary>
    ''' As in each Do method below, exceptions thrown by handlers are caught here and do not reach
    ''' the caller; for a before-event, any Cancel set before the throw still counts.
    ''' </summary>
    Public Sub DoBeforeAddItem(ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeAddItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeAddItem", ex)
        End Try
    End Sub

    Public Event AfterAddItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemEventArgs)
    Public Sub DoAfterAddItem(ByVal e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterAddItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterAddItem", ex)
        End Try
    End Sub

    Public Event BeforeAddTreeItem(ByVal sender As Object, ByVal e As TreeItemBeforeEventArgs)
    Public Sub DoBeforeAddTreeItem(ByVal e As TreeItemBeforeEventArgs)
        Try
            RaiseEvent BeforeAddTreeItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeAddTreeItem", ex)
        End Try
    End Sub

    Public Event AfterAddTreeItem(ByVal sender As Object, ByVal e As TreeItemBeforeEventArgs)
    Public Sub DoAfterAddTreeItem(ByVal e As TreeItemEventArgs)
        Try
            RaiseEvent AfterAddTreeItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterAddTreeItem", ex)
        End Try
    End Sub

    Public Event BeforeRemoveItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Sub DoBeforeRemoveItem(ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeRemoveItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeRemoveItem", ex)
        End Try
    End Sub

    Public Event AfterRemoveItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemEventArgs)
    Public Sub DoAfterRemoveItem(ByVal e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterRemoveItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterRemoveItem", ex)
        End Try
    End Sub

    Public Event BeforeRemoveTreeItem(ByVal sender As Object, ByVal e As TreeItemBeforeEventArgs)
    Public Sub DoBeforeRemoveTreeItem(ByVal e As TreeItemBeforeEventArgs)
        Try
            RaiseEvent BeforeRemoveTreeItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeRemoveTreeItem", ex)
        End Try
    End Sub

    Public Event AfterRemoveTreeItem(ByVal sender As Object, ByVal e As TreeItemBeforeEventArgs)
    Public Sub DoAfterRemoveTreeItem(ByVal e As TreeItemEventArgs)
        Try
            RaiseEvent AfterRemoveTreeItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterRemoveTreeItem", ex)
        End Try
    End Sub

    Public Event BeforeAssignTreeItem(ByVal sender As Object, ByVal e As TreeItemBeforeEventArgs)
    Public Sub DoBeforeAssignTreeItem(ByVal e As TreeItemBeforeEventArgs)
        Try
            RaiseEvent BeforeAssignTreeItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeAssignTreeItem", ex)
        End Try
    End Sub

    Public Event AfterAssignTreeItem(ByVal sender As Object, ByVal e As TreeItemBeforeEventArgs)
    Public Sub DoAfterAssignTreeItem(ByVal e As TreeItemEventArgs)
        Try
            RaiseEvent AfterAssignTreeItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterAssignTreeItem", ex)
        End Try
    End Sub
    '================================================================================================

    Public ReadOnly Property ItemSize() As System.Drawing.Size
        Get
            ' With no tiles this returns an empty Size, so NavigateLeft and NavigateRight then do
            ' not move.
            If Me.SubItems.Count > 0 Then
                Return Me.SubItems(0).Size
            End If
        End Get
    End Property

    Private mImageSize As ImageSizes = Nothing

    <Category("Advanced")> <Browsable(True)> _
    Public Property ImageSize() As ImageSizes
        Get
            Return mImageSize
        End Get
        Set(ByVal value As ImageSizes)
            mImageSize = value
        End Set
    End Property

    ''' <summary>
    ''' Number of eMetroTileColor members, computed on first use.
    ''' </summary>
    Private MaxTileColors As Integer
    Private TileColor As eMetroTileColor = Me.DefaultTileColor
    ''' <summary>
    ''' Steps TileColor to the next enum value and wraps to the zero value at the member count. With
    ''' five members, 4 steps to 5, which is not below 5, so it wraps to 0.
    ''' </summary>
    Private Sub IncreaseTileColor()
        If MaxTileColors = 0 Then
            MaxTileColors = NorlaRix.Cln.Enum.Items(Of eMetroTileColor)().Count
        End If
        TileColor += 1
        If TileColor >= MaxTileColors Then
            TileColor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Starting tile color of each rebuilt level, and the color given back to a tile when it loses
    ''' the selection.
    ''' </summary>
    Private mDefaultTileColor As eMetroTileColor

    <Category("Advanced")> <Browsable(True)> _
    Public Property DefaultTileColor() As eMetroTileColor
        Get
            Return mDefaultTileColor
        End Get
        Set(ByVal value As eMetroTileColor)
            mDefaultTileColor = value
        End Set
    End Property

    ''' <summary>
    ''' When this is nonzero, DoAfterSelectItem paints the selected tile with it; at the zero value,
    ''' selection does not change tile colors.
    ''' </summary>
    Private mSelectedTileColor As eMetroTileColor = Nothing

    <Category("Advanced")> <Browsable(True)> _
    Public Property SelectedTileColor() As eMetroTileColor
        Get
            Return mSelectedTileColor
        End Get
        Set(ByVal value As eMetroTileColor)
            mSelectedTileColor = value
        End Set
    End Property

    Private mIsAlternateColors As Boolean

    <Category("Advanced")> <Browsable(True)> _
    Public Property IsAlternateColors() As Boolean
        Get
            Return mIsAlternateColors
        End Get
        Set(ByVal value As Boolean)
            mIsAlternateColors = value
        End Set
    End Property

    ''' <summary>
    ''' When set and the editor is editable, a click selects without drilling down and a
    ''' double-click sends the Enter key instead of starting an edit.
    ''' </summary>
    Private mIsMultiLevel As Boolean
    <Category("Advanced")> <Browsable(True)> _
    Public Property IsMultiLevel() As Boolean
        Get
            Return mIsMultiLevel
        End Get
        Set(ByVal value As Boolean)
            mIsMultiLevel = value
        End Set
    End Property

    Private LastClickTime As Date
    ''' <summary>
    ''' The item last reported through AfterSelectItem; it can differ from mSelectedItem because
    ''' UnSelectItem does not report.
    ''' </summary>
    Private mOldSelectedItem As MetroTreeItemsEditorItem

    ''' <summary>
    ''' Choose and edit are separate checks, so an editor in choose mode that is also editable does
    ''' both.
    ''' </summary>
    Friend Sub DoItemDoubleClick(ByVal Item As MetroTreeItemsEditorItem)
        If Editor.IsChooseMode Then
            Editor.DoChoose()
        End If
        If Editor.IsEditable Then
            If IsMultiLevel Then
                Editor.DoEnterKey()
            Else
                Editor.DoEdit()
            End If
        End If
    End Sub

    Public Sub DoItemClick(ByVal Item As MetroTreeItemsEditorItem)
        ' Clicks less than 500 ms after the last accepted click are dropped. With clicks at 0, 300
        ' and 600 ms, the first and third are handled, because the dropped one does not update
        ' LastClickTime.
        If LastClickTime.AddMilliseconds(500) > Now Then
            Exit Sub
        End If
        LastClickTime = Now
        Dim Args As New MetroTreeItemsEditorItemBeforeEventArgs(Item)
        DoBeforeItemClick(Args)
        If Args.Cancel Then
            Exit Sub
        End If
        ' Recorded before selection, so it changes even when the click selects nothing new.
        mLastClickedItem = Item
        ' A click on the tile that is already selected makes SelectItem return False, so it only
        ' drills down or raises AfterItemClick when the editor is in Enter-key mode.
        If SelectItem(Item) OrElse Editor.OnKeyEnter Then
            If Item.TreeItem.HasSubItems Then
                ' Drills into children unless the editor is multi-level and editable; Enter-key
                ' mode always drills.
                If Not IsMultiLevel OrElse Not Editor.IsEditable OrElse Editor.OnKeyEnter Then
                    Dim levelbeforeeventargs As New MetroTreeItemsContainerLevelBeforeEventArgs(mSelectedLevel, mSelectedLevel + 1)
                    RaiseEvent BeforeLevelChange(Me, levelbeforeeventargs)
                    If Not levelbeforeeventargs.Cancel Then
                        mSelectedLevel += 1
                        ' The level is incremented first, so this offset is saved under the new
                        ' level's key and restored when going back up.
                        SubScrollPos(mSelectedLevel) = Me.ItemPanel.AutoScrollPosition
                        Me.SetDataSubLevel(Item.TreeItem, New Point(0), True)
                        DoAfterLevelChange(levelbeforeeventargs)
                    End If
                End If
            End If
            DoAfterItemClick(Args)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the selection actually changes; a repeat selection or a cancel
    ''' returns the default False without raising after-events.
    ''' </summary>
    Private Function SelectItem(ByVal Item As MetroTreeItemsEditorItem) As Boolean
        If mSelectedItem Is Item Then
            Return False
        End If
        Dim Args As New MetroTreeItemsEditorItemBeforeEventArgs(Item)
        DoBeforeSelectItem(Args)
        If Args.Cancel Then
            Exit Function
        End If
        ' The same Args object flows into the second before-event, so a cancel in BeforeSelectItem
        ' skips BeforeUserSelectItem.
        DoBeforeUserSelectItem(Args)
        If Args.Cancel Then
            Exit Function
        End If

        If mSelectedItem IsNot Nothing Then
            mSelectedItem.IsChecked = False
        End If
        SelectItem = True
        Item.IsChecked = True
        mSelectedItem = Item
        DoAfterUserSelectItem(Args)
        DoAfterSelectItem(Args)
    End Function

    ''' <summary>
    ''' Unchecks silently: no events and no color reset, which callers do through DoAfterSelectItem
    ''' when needed.
    ''' </summary>
    Private Sub UnSelectItem()
        If mSelectedItem IsNot Nothing Then
            mSelectedItem.IsChecked = False
        End If
        mSelectedItem = Nothing
    End Sub

    Public Event BeforeItemClick(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)

    Public Sub DoBeforeItemClick(ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeItemClick(Me, e)
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.BeforeItemClick", ex)
        End Try
    End Sub

    Public Event AfterItemClick(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemEventArgs)

    Public Sub DoAfterItemClick(ByVal e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterItemClick(Me, e)
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.AfterItemClick", ex)
        End Try
    End Sub

    Public Event BeforeSelectItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)

    Public Sub DoBeforeSelectItem(ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeSelectItem(Me, e)
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.BeforeSelectItem", ex)
        End Try
    End Sub

    Public Event AfterSelectItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemEventArgs)

    ''' <summary>
    ''' Also called from Clear, ClearSelection and every level change, so AfterSelectItem can report
    ''' Nothing.
    ''' </summary>
    Public Sub DoAfterSelectItem(ByVal e As MetroTreeItemsEditorItemEventArgs)
        Try
            ' Raises only when the reported item differs from the last reported one, so repeated
            ' calls with the same item are ignored.
            If Not e.Item Is mOldSelectedItem Then
                ' The enum value is tested as a Boolean, so any nonzero SelectedTileColor turns
                ' recoloring on.
                If SelectedTileColor Then
                    If mOldSelectedItem IsNot Nothing Then
                        mOldSelectedItem.TileColor = Me.DefaultTileColor
                    End If
                    If e.Item IsNot Nothing Then
                        e.Item.TileColor = Me.SelectedTileColor
                    End If
                End If

                mOldSelectedItem = e.Item
                RaiseEvent AfterSelectItem(Me, e)
            End If
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.AfterSelectItem", ex)
        End Try
    End Sub

    Public Event BeforeUserSelectItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)

    Public Sub DoBeforeUserSelectItem(ByVal e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeUserSelectItem(Me, e)
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.BeforeUserSelectItem", ex)
        End Try
    End Sub

    Public Event AfterUserSelectItem(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemEventArgs)

    Public Sub DoAfterUserSelectItem(ByVal e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterUserSelectItem(Me, e)
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.AfterUserSelectItem", ex)
        End Try
    End Sub

    Public Event BeforeClearSelection(ByVal sender As Object, ByVal e As BeforeEventArgs)

    Public Sub DoBeforeClearSelection(ByVal e As BeforeEventArgs)
        Try
            RaiseEvent BeforeClearSelection(Me, e)
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.BeforeClearSelection", ex)
        End Try
    End Sub

    Public Event AfterClearSelection(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub DoAfterClearSelection(ByVal e As System.EventArgs)
        Try
            RaiseEvent AfterClearSelection(Me, e)
        Catch ex As Exception
            [Do].Msg("MetroTreeItemsContainer.AfterClearSelection", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keyed by level number: SubScrollPos holds the scroll offset of the level below each key, and
    ''' SubTreeItems holds the parent shown at that level. Level 0 never has a SubTreeItems entry.
    ''' </summary>
    Private SubScrollPos As New Hashtable
    Private SubTreeItems As New Hashtable

    Public ReadOnly Property IsOnBegin() As Boolean
        Get
            If Me.SubItems.Count = 0 Then
                Return True
            End If
            ' True when the tile at the top position is the first tile.
            Return Me.TopItem Is Me.SubItems(0)
        End Get
    End Property

    ''' <summary>
    ''' Uses a 30-pixel margin; in vertical layout the scrolling is horizontal. For example, panel
    ''' width 400 and scroll X -200 give 400 + 200 + 30 = 630, which is true against a container
    ''' width of 600.
    ''' </summary>
    Public ReadOnly Property IsOnEnd() As Boolean
        Get
            If Me.LayoutOrientation = eOrientation.Vertical Then
                Return ItemPanel.Width - ItemPanel.AutoScrollPosition.X + 30 > Me.Size.Width
            Else
                Return ItemPanel.Height - ItemPanel.AutoScrollPosition.Y + 30 > Me.Size.Height
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only moves up: a target at or below the current level returns at once, without raising
    ''' BeforeLevelChange.
    ''' </summary>
    Public Sub NavigateTo(ByVal Level As Integer)
        If Level >= mSelectedLevel Then
            Exit Sub
        End If
        Dim levelbeforeeventargs As New MetroTreeItemsContainerLevelBeforeEventArgs(mSelectedLevel, Level)
        RaiseEvent BeforeLevelChange(Me, levelbeforeeventargs)
        If levelbeforeeventargs.Cancel Then
            Exit Sub
        End If

        'First set new scroll pos
        Dim NewScrollPos As Point = SubScrollPos(Level + 1)

        ' Drops the parents of every level above the target so they cannot be reused later.
        For n = Level + 1 To mSelectedLevel
            SubTreeItems(n) = Nothing
        Next
        mSelectedLevel = Level
        ' No parent recorded means the target is the root, which is rebuilt from TreeItems.
        If SubTreeItems(mSelectedLevel) Is Nothing Then
            Me.SetDataFirstLevel(Me.TreeItems, NewScrollPos)
        Else
            Me.SetDataSubLevel(SubTreeItems(mSelectedLevel), NewScrollPos, True)
        End If
        SetScrollPosition(NewScrollPos)
        DoAfterLevelChange(levelbeforeeventargs)
    End Sub

    ''' <summary>
    ''' Does nothing at the root level.
    ''' </summary>
    Public Sub NavigateUp()
        If mSelectedLevel <= 0 Then
            Exit Sub
        End If
        Dim levelbeforeeventargs As New MetroTreeItemsContainerLevelBeforeEventArgs(mSelectedLevel, mSelectedLevel - 1)
        RaiseEvent BeforeLevelChange(Me, levelbeforeeventargs)
        If levelbeforeeventargs.Cancel Then
            Exit Sub
        End If
        'First set new scroll pos
        Dim NewScrollPos As Point = SubScrollPos(mSelectedLevel)

        ' SubScrollPos at the current level holds the offset saved when this level was entered, so
        ' the parent level comes back where it was scrolled.
        SubTreeItems(mSelectedLevel) = Nothing
        mSelectedLevel -= 1
        If SubTreeItems(mSelectedLevel) Is Nothing Then
            Me.SetDataFirstLevel(Me.TreeItems, NewScrollPos)
        Else
            Me.SetDataSubLevel(SubTreeItems(mSelectedLevel), NewScrollPos, True)
        End If
        SetScrollPosition(NewScrollPos)
        DoAfterLevelChange(levelbeforeeventargs)
    End Sub

    ''' <summary>
    ''' Needs a selected tile when no parent is recorded for the next level, since it reads
    ''' SelectedItem.TreeItem.
    ''' </summary>
    Public Sub NavigateDown()
        mLastClickedItem = Me.SelectedItem
        Dim levelbeforeeventargs As New MetroTreeItemsContainerLevelBeforeEventArgs(mSelectedLevel, mSelectedLevel + 1)
        RaiseEvent BeforeLevelChange(Me, levelbeforeeventargs)
        If levelbeforeeventargs.Cancel Then
            Exit Sub
        End If
        'First set new scroll pos
        Dim NewScrollPos As Point = New Point(0)

        mSelectedLevel += 1
        ' Saves the offset of the level being left before the panel is rebuilt.
        SubScrollPos(mSelectedLevel) = Me.ItemPanel.AutoScrollPosition
        Dim IsAddItems As Boolean = True
        ' A parent already recorded for the new level is reused; otherwise the selected tile's
        ' tree item becomes the parent.
        Dim SubSelected As ITreeItem = SubTreeItems(mSelectedLevel)
        If SubSelected Is Nothing Then
            ' An item without children still gives a new level, just with no tiles.
            SubSelected = Me.SelectedItem.TreeItem
            IsAddItems = SubSelected.HasSubItems
        Else
            IsAddItems = SubSelected.HasSubItems
        End If
        Me.SetDataSubLevel(SubSelected, NewScrollPos, IsAddItems)
        SetScrollPosition(NewScrollPos)
        DoAfterLevelChange(levelbeforeeventargs)
    End Sub

    Public Sub NavigateBegin()
        SetScrollPosition(New Point(0))
    End Sub

    ''' <summary>
    ''' Moves by one tile: X by the first tile's width in vertical layout, Y by its height
    ''' otherwise; NavigateRight moves by the same amount in the other direction.
    ''' </summary>
    Public Sub NavigateLeft()
        Dim NewScrollPos As Point = ItemPanel.AutoScrollPosition
        If Me.LayoutOrientation = eOrientation.Vertical Then
            NewScrollPos.X += ItemSize.Width
        Else
            NewScrollPos.Y += ItemSize.Height
        End If

        SetScrollPosition(NewScrollPos)
    End Sub

    Public Sub NavigateRight()
        Dim NewScrollPos As Point = ItemPanel.AutoScrollPosition
        If Me.LayoutOrientation = eOrientation.Vertical Then
            NewScrollPos.X -= ItemSize.Width
        Else
            NewScrollPos.Y -= ItemSize.Height
        End If
        SetScrollPosition(NewScrollPos)
    End Sub

    ''' <summary>
    ''' Uses the same 30-pixel margin as IsOnEnd. For example, container width 600 and panel width
    ''' 400 in vertical layout give X = -(600 - 400 + 30) = -230.
    ''' </summary>
    Public Sub NavigateEnd()
        Dim NewScrollPos As Point = ItemPanel.AutoScrollPosition
        If Me.LayoutOrientation = eOrientation.Vertical Then
            NewScrollPos.X = -(Me.Size.Width - ItemPanel.Width + 30)
        Else
            NewScrollPos.Y = -(Me.Size.Height - ItemPanel.Height + 30)
        End If
        SetScrollPosition(NewScrollPos)
    End Sub

    ''' <summary>
    ''' Recalculates the layout after each scroll change so the tiles are placed at the new offset.
    ''' </summary>
    Private Sub SetScrollPosition(ByVal Position As Point)
        ItemPanel.AutoScrollPosition = Position
        ItemPanel.RecalcLayout()
    End Sub

    Private mTopItem As MetroTreeItemsEditorItem

    ''' <summary>
    ''' Raises AfterTopItemChanged only when the top tile differs from the previous one, which
    ''' includes changes to and from Nothing.
    ''' </summary>
    Private Sub ItemPanel_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles ItemPanel.Invalidated
        Dim NewTopItem As MetroTreeItemsEditorItem = Me.TopItem
        If mTopItem IsNot NewTopItem Then
            mTopItem = NewTopItem
            RaiseEvent AfterTopItemChanged(Me, New MetroTreeItemsEditorItemEventArgs(NewTopItem))
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests at the point one tile size in from the origin and returns the tile found there, if
    ''' it is one of the shown tiles.
    ''' </summary>
    Public ReadOnly Property TopItem() As MetroTreeItemsEditorItem
        Get
            Dim ItemSizeValue As System.Drawing.Size
            ' A nonzero count is treated as True.
            If Me.SubItems.Count Then
                ItemSizeValue = Me.SubItems(0).Size
                Dim Item As BaseItem = ItemAtLocation(ItemSizeValue.Width, ItemSizeValue.Height)
                ' The loop casts every tile to MetroTreeItemsEditorItem, so SubItems is expected
                ' to contain only that type.
                For Each cItem As MetroTreeItemsEditorItem In Me.SubItems
                    If Item Is cItem Then
                        Return cItem
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property

    Public Event AfterTopItemChanged(ByVal sender As Object, ByVal e As MetroTreeItemsEditorItemEventArgs)

    ''' <summary>
    ''' Builds the event args from the current level to NewLevel; equal levels raise nothing.
    ''' </summary>
    Private Sub DoAfterLevelChange(ByVal NewLevel As Integer)
        Dim beforeEventArgs = New MetroTreeItemsContainerLevelBeforeEventArgs(mSelectedLevel, NewLevel)
        DoAfterLevelChange(beforeEventArgs)
    End Sub

    ''' <summary>
    ''' Writes NewLevel to mSelectedLevel even when a caller already set it, then reports the
    ''' selection again. After a rebuild SelectedItem is Nothing, so listeners see a deselection if
    ''' a tile was reported before.
    ''' </summary>
    Private Sub DoAfterLevelChange(ByVal Args As MetroTreeItemsContainerLevelEventArgs)
        If Args.OldLevel = Args.NewLevel Then Return
        mSelectedLevel = Args.NewLevel
        RaiseEvent AfterLevelChange(Me, Args)
        DoAfterSelectItem(New MetroTreeItemsEditorItemBeforeEventArgs(SelectedItem))
    End Sub

    Public Event BeforeLevelChange(ByVal Sender As Object, ByVal e As MetroTreeItemsContainerLevelBeforeEventArgs)
    Public Event AfterLevelChange(ByVal Sender As Object, ByVal e As MetroTreeItemsContainerLevelEventArgs)

End Class
End Namespace
