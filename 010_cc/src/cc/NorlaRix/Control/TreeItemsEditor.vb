Imports System.ComponentModel
Imports cc.NorlaRix.Build
Imports DevComponents.DotNetBar

Namespace cc.NorlaRix.Control

''' <summary>
''' A tree of ITreeItems on the AdvTree: SetData shows an item and its sub-items, each as a Node
''' that knows its TreeItem; BeforeAssignTreeItem lets the caller dress each node (IsBaseType: the
''' node's item is of BaseType). With IsEditable the tool bar offers new, edit (also a double
''' click) and delete; each asks its Before event first, and the caller makes or changes the item
''' and calls Add, Update or Remove. The tool bar docks above the tree in the tree's parent, so the
''' tree is meant to fill its parent; IsHideToolbar hides it.
''' </summary>
Public Class TreeItemsEditor
    Inherits DevComponents.AdvTree.AdvTree

    ''' <summary>A node of a tree item.</summary>
    Public Class Node
        Inherits DevComponents.AdvTree.Node
        Public ReadOnly TreeItem As ITreeItem
        Public Sub New(ByVal TreeItem As ITreeItem)
            MyBase.New(TreeItem.Text)
            Me.TreeItem = TreeItem
        End Sub
    End Class

    ''' <summary>Node styles made from colours.</summary>
    Public Shadows Class Styles
        Public Shared Function GetStyle(ByVal BackColor As Color, ByVal TextColor As Color) As ElementStyle
            Return New ElementStyle With {.BackColor = BackColor, .TextColor = TextColor}
        End Function
    End Class

    Public Enum ButtonImageStyles
        Standard
        ForwardBackApplication
    End Enum

    Public Event BeforeAssignTreeItem(ByVal sender As Object, ByVal e As TreeItemsEditorBeforeEventArgs)
    Public Event BeforeNewTreeItem(ByVal sender As Object, ByVal e As TreeItemsEditorEditBeforeEventArgs)
    Public Event BeforeEditTreeItem(ByVal sender As Object, ByVal e As TreeItemsEditorEditBeforeEventArgs)
    Public Event BeforeDeleteTreeItem(ByVal sender As Object, ByVal e As TreeItemsEditorBeforeEventArgs)
    Public Event AfterDeleteTreeItem(ByVal sender As Object, ByVal e As TreeItemEventArgs)

    Public ReadOnly ToolBar As New DevComponents.DotNetBar.Bar
    Public ReadOnly FirstColumn As New DevComponents.AdvTree.ColumnHeader
    Public BaseType As Type
    Public IsEditable As Boolean
    ''' <summary>Only stored: the stand-in tree does not print.</summary>
    Public IsPrinting As Boolean
    Public IsSortEnabled As Boolean = True
    ''' <summary>Only stored: the tool bar shows texts.</summary>
    Public ButtonImageStyle As ButtonImageStyles
    Public RootImage As Build.ImageItem
    Public StyleBold As New ElementStyle
    ''' <summary>Only stored: the tree shows its selection itself.</summary>
    Public StyleSelected As New ElementStyle
    Private mRootNode As Node
    Private mIsHideToolbar As Boolean

    Public Sub New()
        Columns.Add(FirstColumn)
        ToolBar.Dock = DockStyle.Top
        ToolBar.Height = 26
    End Sub

    Public ReadOnly Property RootNode As Node
        Get
            Return mRootNode
        End Get
    End Property

    <Browsable(True), Category("Advanced")>
    Public Property IsHideToolbar As Boolean
        Get
            Return mIsHideToolbar
        End Get
        Set(ByVal value As Boolean)
            mIsHideToolbar = value
            ToolBar.Visible = Not value
        End Set
    End Property

    <Browsable(True), Category("Advanced")>
    Public Property IsHideNodeConnector As Boolean
        Get
            Return Not ShowLines
        End Get
        Set(ByVal value As Boolean)
            ShowLines = Not value
            ShowRootLines = Not value
        End Set
    End Property

    ''' <summary>Makes the tool bar's buttons: new, edit and delete when editable.</summary>
    Public Sub Fill()
        StyleBold.Font = New Font(Font, FontStyle.Bold)
        ToolBar.Items.Clear()
        If IsEditable Then
            ToolBar.Items.Add(NewButton("bNew", cc.My.Texts.[New], AddressOf DoNew))
            ToolBar.Items.Add(NewButton("bEdit", cc.My.Texts.Edit, AddressOf DoEdit))
            ToolBar.Items.Add(NewButton("bDelete", cc.My.Texts.Delete, AddressOf DoDelete))
        End If
    End Sub

    Private Function NewButton(ByVal Name As String, ByVal Text As String, ByVal Action As EventHandler) As ButtonItem
        Dim b As New ButtonItem(Name, Text)
        AddHandler b.Click, Action
        Return b
    End Function

    Public Sub Clear()
        Nodes.Clear()
        mRootNode = Nothing
    End Sub

    ''' <summary>Shows TreeItem as the root and its sub-items below it.</summary>
    Public Sub SetData(ByVal TreeItem As ITreeItem)
        Clear()
        BeginUpdate()
        mRootNode = AddNode(Nodes, TreeItem)
        If RootImage IsNot Nothing AndAlso mRootNode IsNot Nothing Then mRootNode.Image = RootImage.Image16
        EndUpdate()
        If mRootNode IsNot Nothing Then mRootNode.Expand()
    End Sub

    Public Sub Quit()
        Clear()
        If ToolBar.Parent IsNot Nothing AndAlso ToolBar.Parent IsNot Me Then ToolBar.Parent.Controls.Remove(ToolBar)
    End Sub

    ''' <summary>Adds the node of a new item under its parent item's node (or the root) and selects it.</summary>
    Public Sub Add(ByVal TreeItem As ITreeItem)
        Dim Parent As Node = FindNode(mRootNode, TreeItem.ParentItem)
        If Parent Is Nothing Then Parent = mRootNode
        If Parent Is Nothing Then Return
        SelectedNode = AddNode(Parent.Nodes, TreeItem)
    End Sub

    ''' <summary>Shows the item's text again.</summary>
    Public Sub Update(ByVal TreeItem As ITreeItem)
        Dim n As Node = FindNode(mRootNode, TreeItem)
        If n IsNot Nothing Then n.Text = TreeItem.Text
    End Sub

    Public Sub Remove(ByVal TreeItem As ITreeItem)
        Dim n As Node = FindNode(mRootNode, TreeItem)
        If n IsNot Nothing Then n.Remove()
    End Sub

    Private Function AddNode(ByVal List As TreeNodeCollection, ByVal TreeItem As ITreeItem) As Node
        If TreeItem Is Nothing Then Return Nothing
        Dim n As New Node(TreeItem)
        Dim IsBase As Boolean = BaseType IsNot Nothing AndAlso BaseType.IsInstanceOfType(TreeItem.Item)
        If Not IsBase Then n.Style = StyleBold
        If TreeItem.ImageItem IsNot Nothing Then n.Image = TreeItem.ImageItem.Image16
        List.Add(n)
        Dim e As New TreeItemsEditorBeforeEventArgs(TreeItem, n, IsBase)
        RaiseEvent BeforeAssignTreeItem(Me, e)
        If e.Cancel Then
            n.Remove()
            Return Nothing
        End If
        If TreeItem.HasSubItems Then
            Dim Items As IEnumerable(Of ITreeItem) = TreeItem.SubItems.ToList
            If IsSortEnabled Then Items = Items.OrderBy(Function(i) i.Text, StringComparer.CurrentCultureIgnoreCase)
            For Each Item As ITreeItem In Items
                AddNode(n.Nodes, Item)
            Next
        End If
        Return n
    End Function

    Private Function FindNode(ByVal Start As TreeNode, ByVal TreeItem As ITreeItem) As Node
        If Start Is Nothing OrElse TreeItem Is Nothing Then Return Nothing
        Dim n As Node = TryCast(Start, Node)
        If n IsNot Nothing AndAlso (n.TreeItem Is TreeItem OrElse n.TreeItem.Name = TreeItem.Name) Then Return n
        For Each c As TreeNode In Start.Nodes
            n = FindNode(c, TreeItem)
            If n IsNot Nothing Then Return n
        Next
        Return Nothing
    End Function

    Private ReadOnly Property SelectedTreeItem As ITreeItem
        Get
            Dim n As Node = TryCast(SelectedNode, Node)
            Return If(n Is Nothing, Nothing, n.TreeItem)
        End Get
    End Property

    Private Sub DoNew(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent BeforeNewTreeItem(Me, New TreeItemsEditorEditBeforeEventArgs(SelectedTreeItem, TryCast(SelectedNode, Node), False))
    End Sub

    Private Sub DoEdit(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ITreeItem = SelectedTreeItem
        If Item Is Nothing OrElse Item Is mRootNode.TreeItem Then Return
        Dim be As New TreeItemsEditorEditBeforeEventArgs(Item, TryCast(SelectedNode, Node), True)
        RaiseEvent BeforeEditTreeItem(Me, be)
        If Not be.Cancel Then Update(Item)
    End Sub

    Private Sub DoDelete(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ITreeItem = SelectedTreeItem
        If Item Is Nothing OrElse Item Is mRootNode.TreeItem Then Return
        Dim be As New TreeItemsEditorBeforeEventArgs(Item, TryCast(SelectedNode, Node), True)
        RaiseEvent BeforeDeleteTreeItem(Me, be)
        If Not be.Cancel Then
            Remove(Item)
            RaiseEvent AfterDeleteTreeItem(Me, New TreeItemEventArgs(Item))
        End If
    End Sub

    Protected Overrides Sub OnNodeMouseDoubleClick(ByVal e As TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseDoubleClick(e)
        If IsEditable Then DoEdit(Me, e)
    End Sub

    ''' <summary>The tool bar goes into the parent, docked just before the tree.</summary>
    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        If Parent IsNot Nothing AndAlso ToolBar.Parent IsNot Parent Then
            Parent.Controls.Add(ToolBar)
            Parent.Controls.SetChildIndex(ToolBar, Parent.Controls.GetChildIndex(Me) + 1)
        End If
    End Sub
End Class

''' <summary>
''' A tree item on its way into the tree: its node, and whether its item is of the tree's BaseType.
''' </summary>
Public Class TreeItemsEditorBeforeEventArgs
    Inherits TreeItemBeforeEventArgs
    Public ReadOnly Node As TreeItemsEditor.Node
    Public ReadOnly IsBaseType As Boolean
    Public Sub New(ByVal TreeItem As ITreeItem, ByVal Node As TreeItemsEditor.Node, ByVal IsBaseType As Boolean)
        MyBase.New(TreeItem)
        Me.Node = Node
        Me.IsBaseType = IsBaseType
    End Sub
End Class

''' <summary>
''' New or edit asked for: TreeItem is the item to edit (for new, the selected one).
''' </summary>
Public Class TreeItemsEditorEditBeforeEventArgs
    Inherits TreeItemsEditorBeforeEventArgs
    Public Sub New(ByVal TreeItem As ITreeItem, ByVal Node As TreeItemsEditor.Node, ByVal IsBaseType As Boolean)
        MyBase.New(TreeItem, Node, IsBaseType)
    End Sub
End Class

End Namespace
