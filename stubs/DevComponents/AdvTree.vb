' Stand-in for DevComponents DotNetBar (its AdvTree), written for this code base: a tree over the WinForms TreeView.
' A Node is a TreeNode with cells (the first cell is the node's own text and image, the others are
' shown after it), styles for its colours, and mouse events with the node under the pointer.
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Public Class TreeNodeMouseEventArgs
        Inherits EventArgs
        Public ReadOnly Node As Node
        Public ReadOnly Button As MouseButtons
        Public ReadOnly Clicks As Integer
        Public ReadOnly X As Integer
        Public ReadOnly Y As Integer
        Public Sub New(ByVal Node As Node, ByVal Button As MouseButtons, ByVal Clicks As Integer, ByVal X As Integer, ByVal Y As Integer)
            Me.Node = Node
            Me.Button = Button
            Me.Clicks = Clicks
            Me.X = X
            Me.Y = Y
        End Sub
    End Class

    ''' <summary>The images of a cell.</summary>
    Public Class CellImages
        Private ReadOnly Cell As Cell
        Private mImage As Image
        Private mImageMouseOver As Image

        Friend Sub New(ByVal Cell As Cell)
            Me.Cell = Cell
        End Sub

        Public Property Image As Image
            Get
                Return mImage
            End Get
            Set(ByVal value As Image)
                mImage = value
                Cell.Changed()
            End Set
        End Property

        Public Property ImageMouseOver As Image
            Get
                Return mImageMouseOver
            End Get
            Set(ByVal value As Image)
                mImageMouseOver = value
                Cell.Changed()
            End Set
        End Property
    End Class

    ''' <summary>A cell of a node.</summary>
    Public Class Cell
        Friend Node As Node
        Private mText As String = ""

        Public Sub New()
            Images = New CellImages(Me)
        End Sub

        Public Sub New(ByVal Text As String)
            Me.New()
            mText = If(Text, "")
        End Sub

        Public ReadOnly Property Images As CellImages
        Public Property Tag As Object

        Public Property Text As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = If(value, "")
                Changed()
            End Set
        End Property

        ''' <summary>Where the cell's image is drawn, in tree coordinates.</summary>
        Public ReadOnly Property ImageBounds As Rectangle
            Get
                If Node Is Nothing OrElse Node.TreeView Is Nothing Then Return Rectangle.Empty
                Dim b As Rectangle = Node.Bounds
                Dim Size As Size = Node.TreeView.ImageList.ImageSize
                Return New Rectangle(b.Left - Size.Width - 3, b.Top, Size.Width, Size.Height)
            End Get
        End Property

        Friend Sub Changed()
            If Node IsNot Nothing Then Node.ShowCells()
        End Sub
    End Class

    Public Class CellCollection
        Inherits System.Collections.ObjectModel.Collection(Of Cell)

        Private ReadOnly Node As Node

        Friend Sub New(ByVal Node As Node)
            Me.Node = Node
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Cell)
            MyBase.InsertItem(index, item)
            item.Node = Node
            Node.ShowCells()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            Node.ShowCells()
        End Sub
    End Class

    ''' <summary>A node: a TreeNode whose text and image come from its cells.</summary>
    Public Class Node
        Inherits TreeNode

        Private ReadOnly mCells As CellCollection
        Private mStyle As ElementStyle
        Private mHover As Boolean

        Public Sub New()
            mCells = New CellCollection(Me)
            mCells.Add(New Cell())
        End Sub

        Public Sub New(ByVal Text As String)
            Me.New()
            mCells(0).Text = Text
        End Sub

        Public ReadOnly Property Cells As CellCollection
            Get
                Return mCells
            End Get
        End Property

        ''' <summary>Adds Count empty cells after the others.</summary>
        Public Sub AddCells(ByVal Count As Integer)
            For i As Integer = 1 To Count
                mCells.Add(New Cell())
            Next
        End Sub

        Public Property Selectable As Boolean = True
        Public Property ExpandVisibility As eNodeExpandVisibility
        Public Property NodesIndent As Integer
        Public Property StyleMouseOver As ElementStyle

        Public Shadows Property Text As String
            Get
                Return mCells(0).Text
            End Get
            Set(ByVal value As String)
                mCells(0).Text = value
            End Set
        End Property

        Public Property Image As Image
            Get
                Return mCells(0).Images.Image
            End Get
            Set(ByVal value As Image)
                mCells(0).Images.Image = value
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(ByVal value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        Public Property Style As ElementStyle
            Get
                Return mStyle
            End Get
            Set(ByVal value As ElementStyle)
                mStyle = value
                ShowStyle()
            End Set
        End Property

        Public ReadOnly Property Tree As AdvTree
            Get
                Return TryCast(TreeView, AdvTree)
            End Get
        End Property

        Public Sub Invalidate()
            If TreeView IsNot Nothing AndAlso TreeView.IsHandleCreated Then
                Dim b As Rectangle = Bounds
                TreeView.Invalidate(New Rectangle(0, b.Top, TreeView.ClientSize.Width, b.Height))
            End If
        End Sub

        Friend Sub SetHover(ByVal Value As Boolean)
            mHover = Value
            ShowStyle()
            ShowCells()
        End Sub

        Private Sub ShowStyle()
            Dim s As ElementStyle = If(mHover AndAlso StyleMouseOver IsNot Nothing, StyleMouseOver, mStyle)
            If s Is Nothing Then Return
            BackColor = s.BackColor
            ForeColor = s.TextColor
            If s.Font IsNot Nothing Then NodeFont = s.Font
        End Sub

        ''' <summary>Shows the cells' texts and the first cell's image (its mouse-over image while hovered).</summary>
        Friend Sub ShowCells()
            MyBase.Text = String.Join("    ", mCells.Select(Function(c) c.Text).Where(Function(x) x <> "").ToArray())
            Dim Img As Image = mCells(0).Images.Image
            If mHover AndAlso mCells(0).Images.ImageMouseOver IsNot Nothing Then Img = mCells(0).Images.ImageMouseOver
            Dim t As AdvTree = Tree
            If t Is Nothing Then Return
            Dim Key As String = t.ImageKeyOf(Img)
            If ImageKey <> Key Then
                ImageKey = Key
                SelectedImageKey = Key
            End If
        End Sub
    End Class

    ''' <summary>A column of the tree; only stored.</summary>
    Public Class ColumnHeader
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public ReadOnly Property Width As New ColumnWidth
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ColumnWidth
        Public Property Absolute As Integer
        Public Property Relative As Integer
        Public Property AutoSize As Boolean
        Public Property AutoSizeMinHeader As Boolean
    End Class

    Public Class ColumnHeaderCollection
        Inherits System.Collections.ObjectModel.Collection(Of ColumnHeader)
    End Class

    Public Class ElementStyleCollection
        Inherits System.Collections.ObjectModel.Collection(Of ElementStyle)
    End Class

    ''' <summary>A tree of Nodes.</summary>
    Public Class AdvTree
        Inherits TreeView
        Implements ISupportInitialize

        Private ReadOnly Images As New Dictionary(Of Image, String)
        Private mHovered As Node
        Private mIndent As Integer

        Public Event NodeMouseDown(ByVal sender As Object, ByVal e As TreeNodeMouseEventArgs)
        Public Event NodeMouseUp(ByVal sender As Object, ByVal e As TreeNodeMouseEventArgs)
        Public Event NodeMouseMove(ByVal sender As Object, ByVal e As TreeNodeMouseEventArgs)
        Public Event NodeMouseLeave(ByVal sender As Object, ByVal e As TreeNodeMouseEventArgs)

        Public Sub New()
            ImageList = New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
            HideSelection = False
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property Styles As New ElementStyleCollection
        Public ReadOnly Property Columns As New ColumnHeaderCollection
        Public Property ColumnsVisible As Boolean = True
        Public Property LicenseKey As String = ""

        ''' <summary>The indent; negative values are kept but shown as 0.</summary>
        Public Shadows Property Indent As Integer
            Get
                Return mIndent
            End Get
            Set(ByVal value As Integer)
                mIndent = value
                MyBase.Indent = Math.Max(value, 0)
            End Set
        End Property

        Public Shadows Property SelectedNode As Node
            Get
                Return TryCast(MyBase.SelectedNode, Node)
            End Get
            Set(ByVal value As Node)
                MyBase.SelectedNode = value
            End Set
        End Property

        ''' <summary>The image list key of an image (added on first use); "" for none.</summary>
        Friend Function ImageKeyOf(ByVal Img As Image) As String
            If Img Is Nothing Then Return ""
            Dim Key As String = Nothing
            If Not Images.TryGetValue(Img, Key) Then
                Key = "i" & Images.Count
                Images(Img) = Key
                ImageList.Images.Add(Key, Img)
            End If
            Return Key
        End Function

        Protected Overrides Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
            Dim n As Node = TryCast(e.Node, Node)
            If n IsNot Nothing AndAlso Not n.Selectable Then e.Cancel = True
            MyBase.OnBeforeSelect(e)
        End Sub

        Private Function Args(ByVal n As Node, ByVal e As MouseEventArgs) As TreeNodeMouseEventArgs
            Return New TreeNodeMouseEventArgs(n, e.Button, e.Clicks, e.X, e.Y)
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim n As Node = TryCast(GetNodeAt(e.Location), Node)
            If n IsNot Nothing Then RaiseEvent NodeMouseDown(Me, Args(n, e))
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim n As Node = TryCast(GetNodeAt(e.Location), Node)
            If n IsNot Nothing Then RaiseEvent NodeMouseUp(Me, Args(n, e))
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim n As Node = TryCast(GetNodeAt(e.Location), Node)
            If n IsNot mHovered Then
                LeaveHovered(e)
                mHovered = n
                If n IsNot Nothing Then n.SetHover(True)
            End If
            If n IsNot Nothing Then RaiseEvent NodeMouseMove(Me, Args(n, e))
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            LeaveHovered(New MouseEventArgs(MouseButtons.None, 0, -1, -1, 0))
        End Sub

        Private Sub LeaveHovered(ByVal e As MouseEventArgs)
            If mHovered Is Nothing Then Return
            Dim n As Node = mHovered
            mHovered = Nothing
            n.SetHover(False)
            RaiseEvent NodeMouseLeave(Me, Args(n, e))
        End Sub

        ''' <summary>Nodes added before the tree knew them get their images now.</summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            RefreshNodes(Nodes)
        End Sub

        Private Sub RefreshNodes(ByVal List As TreeNodeCollection)
            For Each t As TreeNode In List
                Dim n As Node = TryCast(t, Node)
                If n IsNot Nothing Then n.ShowCells()
                RefreshNodes(t.Nodes)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
            RefreshNodes(Nodes)
        End Sub
    End Class

End Namespace
