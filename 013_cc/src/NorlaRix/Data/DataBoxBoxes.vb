' Keeps a DataBox's child boxes in an ArrayList and mirrors every change in the parent's XML
' element. Adding a box imports a foreign element into the parent's document, looking up a missing
' name creates the child, and remove, insert and swap move the XML nodes together with the list
' entries. Names are matched with String.Equals, so lookups are case-sensitive. The list is filled
' either directly while the parent is initializing or through SetBox, which chooses between
' import, replacing a same-named sibling and a plain append.
Option Compare Text
Imports System.Xml
Namespace NorlaRix.Data
Partial Public Class DataBox
    ''' <summary>
    ''' Nested in DataBox so it can reach the parent's private RootNode, BaseDoc and Initializing
    ''' members.
    ''' </summary>
    <Serializable()> _
    Public Class DataBoxBoxes
        Inherits MarshalByRefObject
        Implements IList
        Public Parent As DataBox
        Private Boxes As New ArrayList
        ''' <summary>
        ''' Guards the one-time initialization pass in GetEnumerator.
        ''' </summary>
        Private IsBoxesInitialized As Boolean 'Items to the List already materliazed
        Public Sub New(ByVal Parent As DataBox)
            Me.Parent = Parent
        End Sub
        ''' <summary>
        ''' First removes each box's element by name, then removes every remaining child node, text
        ''' and CDATA included, and finally empties the list. The element keeps only its attributes.
        ''' </summary>
        Public Sub Clear() Implements System.Collections.IList.Clear
            Dim B As DataBox
            For Each B In Boxes
                Try
                    If B.Name > "" AndAlso Not Parent.RootNode Is Nothing Then
                        Dim CB As XmlNode = Parent.RootNode.SelectSingleNode(DataBox.Encode(B.Name))
                        If Not CB Is Nothing Then Parent.RootNode.RemoveChild(CB)
                    End If
                Catch ex As Exception
                End Try
            Next
            Try
                While Not Parent.RootNode.ChildNodes.Count = 0
                    Parent.RootNode.RemoveChild(Parent.RootNode.ChildNodes.Item(0))
                End While
            Catch ex As Exception
            End Try
            Boxes.Clear()
        End Sub

        ''' <summary>
        ''' The setter ignores Name: the box is placed by its own name through SetBox.
        ''' </summary>
        Default Public Property Box(ByVal Name As String) As DataBox
            Get
                Return GetBox(Name)
            End Get
            Set(ByVal Value As DataBox)
                DataBox.GetNameOf(Name)
                SetBox(Value)
            End Set
        End Property
        ''' <summary>
        ''' An existing box gets its lazy children built before it is returned. A missing name is
        ''' created through the DataBox constructor that binds to or appends the element, and is
        ''' added if that constructor did not register it. Nothing or "" gives Nothing.
        ''' </summary>
        Public Function GetBox(ByVal Name As String) As DataBox
            If IsNothing(Name) Then Return Nothing
            With Me
                Dim Ix As Integer = .GetItemIndex(Name)
                If Ix >= 0 Then
                    GetBox = CType(.Boxes.Item(Ix), DataBox)
                    GetBox = GetBox.CheckIfInitialized()
                Else
                    If Name > "" Then
                        GetBox = New DataBox(Name, .Parent)
                        If Not .Contains(GetBox) Then .Add(GetBox)
                    Else
                        GetBox = Nothing
                    End If
                End If
            End With
        End Function
        ''' <summary>
        ''' Exact, case-sensitive match on the first box with this name, e.g. "ui" does not find
        ''' "Ui". Rename, by contrast, ignores case.
        ''' </summary>
        Public Function GetItemIndex(ByVal Name As String) As Integer
            Dim Ix As Integer
            DataBox.GetNameOf(Name)
            With Me
                For Ix = 0 To .Boxes.Count - 1
                    If CType(.Boxes.Item(Ix), DataBox).Name.Equals(Name) Then Return Ix
                Next
            End With
            Return -1
        End Function
        Public ReadOnly Property Exists(ByVal Name As String) As Boolean
            Get
                Return GetItemIndex(Name) >= 0
            End Get
        End Property

        ''' <summary>
        ''' Adds or replaces a box and keeps the XML in step. Returns the list index.
        ''' </summary>
        Private Function SetBox(ByVal Box As DataBox) As Integer
            If Parent.Initializing Then
                SetBox = Me.Boxes.Add(Box)
            Else
                If Not Me.Parent Is Nothing Then
                    ' AndAlso binds tighter than OrElse. So the element is imported when the box's
                    ' document differs, when it has a different non-null parent, or when its
                    ' element is not a direct child of the parent's element.
                    If Not Parent.BaseDoc Is Box.BaseDoc OrElse (Not Box.Parent Is Nothing AndAlso Not Box.Parent Is Parent OrElse Not Box.XMLNode.ParentNode Is Parent.XMLNode) Then
                        Dim E As XmlNode = Me.Parent.BaseDoc.ImportNode(Box.RootNode, True)
                        Dim Replaced As Boolean
                        ' The imported copy replaces the first child element with the same encoded
                        ' name, unless doubles are allowed; otherwise it is appended.
                        If Not Box.AllowMeAsDoubleNode Then
                            For Each Nd As XmlNode In Parent.RootNode.ChildNodes
                                If Nd.Name.Equals(E.Name) Then
                                    Me.Parent.RootNode.ReplaceChild(E, Nd)
                                    Replaced = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not Replaced Then Me.Parent.RootNode.AppendChild(E)
                        ' The box and its descendants are rebound to the imported nodes; its old
                        ' element and document are no longer used.
                        Box.BaseDoc = E.OwnerDocument
                        Box.RootNode = E
                        SetNewBaseDocRefs(Box)
                    End If
                End If
                Box.Parent = Me.Parent
                Dim i As Integer = Me.GetItemIndex(Box.Name)
                ' A new name, or allowed doubles, appends to the list. A known name replaces the
                ' list entry at the same index.
                If i < 0 OrElse Box.AllowMeAsDoubleNode Then
                    SetBox = Boxes.Add(Box)
                Else
                    If Not Box.AllowMeAsDoubleNode Then
                        ' If the same-named element found under the parent is not this box's
                        ' element and its content differs, this box's element takes its place.
                        Dim BN As XmlNode = Me.Parent.RootNode.SelectSingleNode(DataBox.Encode(Box.Name))
                        If Not BN Is Box.XMLRoot AndAlso Not IsNothing(BN) Then
                            If Not Box.XMLRoot.OuterXml = BN.OuterXml Then
                                Dim DoRep As Boolean
                                ' In a document whose second top-level node carries the name
                                ' tested here, the element is replaced only when that node has
                                ' Version "1.1". In every other document it is always replaced.
                                If BN.OwnerDocument.ChildNodes.Count > 1 AndAlso BN.OwnerDocument.ChildNodes(1).Name = "ELOService" Then
                                    If BN.OwnerDocument.ChildNodes(1).Attributes Is Nothing OrElse BN.OwnerDocument.ChildNodes(1).Attributes.Item("Version") Is Nothing Then
                                    Else
                                        DoRep = BN.OwnerDocument.ChildNodes.Item(1).Attributes.Item("Version").Value = "1.1"
                                    End If
                                Else
                                    DoRep = True
                                End If
                                If DoRep Then
                                    Me.Parent.RootNode.ReplaceChild(Box.XMLRoot, BN)
                                    SetNewBaseDocRefs(Box)
                                End If
                            End If
                        End If
                    End If
                    Boxes.Item(i) = Box
                    SetBox = i
                End If
            End If
        End Function
        ''' <summary>
        ''' Walks the element children recursively and points each existing child box of the same
        ''' name at its element. Exists is checked first, so no boxes are created.
        ''' </summary>
        Private Sub SetNewBaseDocRefs(ByVal Box As DataBox)
            For Each Item As Object In Box.XMLNode.ChildNodes
                If TypeOf Item Is XmlElement AndAlso Box.Boxes.Exists(Item.Name) Then
                    Dim B As DataBox = Box.Box(Item.Name)
                    B.RootNode = Item
                    SetNewBaseDocRefs(B)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Appends without any name check or XML work; the caller has already attached the element.
        ''' </summary>
        Protected Friend Sub AddNewBox(ByVal Box As DataBox)
            Boxes.Add(Box)
        End Sub

        ''' <summary>
        ''' Out of range, the getter returns -1 rather than Nothing. The setter only checks the
        ''' index: the box is placed by its name through SetBox.
        ''' </summary>
        Public Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
            Get
                If index >= 0 And index < Me.Boxes.Count Then
                    Item = Me.Boxes.Item(index)
                    CType(Item, DataBox).CheckIfInitialized()
                Else
                    Item = -1
                End If
            End Get
            Set(ByVal Value As Object)
                If index >= 0 And index < Me.Boxes.Count AndAlso TypeOf Value Is DataBox Then SetBox(CType(Value, DataBox))
            End Set
        End Property
        Public Property Item(ByVal Name As String) As DataBox
            Get
                Return GetBox(Name)
            End Get
            Set(ByVal Value As DataBox)
                SetBox(Value)
            End Set
        End Property
        ''' <summary>
        ''' Accepts a box, compared by reference, or a name, looked up by GetItemIndex. Any other
        ''' value gives -1.
        ''' </summary>
        Public Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
            If TypeOf value Is DataBox Then
                Return Boxes.IndexOf(value)
            ElseIf TypeOf value Is String Then
                Return Me.GetItemIndex(value)
            Else
                Return -1
            End If
        End Function
        Protected Friend Function Add(ByVal value As Object) As Integer
            If TypeOf value Is DataBox Then
                Return SetBox(CType(value, DataBox))
            Else
                Return -1
            End If
        End Function
        Private Function IAdd(ByVal value As Object) As Integer Implements System.Collections.IList.Add
            Return Add(value)
        End Function
        ''' <summary>
        ''' Only a box whose name is not yet present is inserted. An index at or past the end
        ''' appends. Otherwise the box's element goes before the first element named like the box at
        ''' that index; it must already belong to the parent's document.
        ''' </summary>
        Private Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
            If TypeOf value Is DataBox Then
                Dim Box As DataBox = CType(value, DataBox)
                If GetItemIndex(Box.Name) < 0 And index >= 0 Then
                    If index >= Boxes.Count Then
                        Add(Box)
                    Else
                        Dim N As String = Boxes.Item(index).name
                        Dim BN As XmlNode = Parent.RootNode.SelectSingleNode(DataBox.Encode(N))
                        Me.Parent.RootNode.InsertBefore(Box.RootNode, BN)
                        Boxes.Insert(index, value)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' SetBox first adopts or imports the box, then Remove detaches it, so its element and list
        ''' entry can be reinserted in front of the box now at Index. Parent is restored last
        ''' because Remove cleared it.
        ''' </summary>
        Public Sub InsertBox(ByVal Index As Integer, ByVal Box As DataBox)
            If Index = Boxes.Count Then Add(Box) : Exit Sub
            Me.SetBox(Box)
            Remove(Box)
            Dim B1 As DataBox = CType(Boxes.Item(Index), DataBox)
            Dim N1 As XmlNode = B1.XMLNode
            Parent.RootNode.InsertBefore(Box.RootNode, N1)
            Boxes.Insert(Index, Box)
            Box.Parent = Me.Parent
        End Sub
        Private Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
            Boxes.CopyTo(array, index)
        End Sub

        ''' <summary>
        ''' Looks the boxes up through Box, so a name that does not exist creates that child first.
        ''' </summary>
        Public Sub Swap(ByVal Name1 As String, ByVal Name2 As String)
            If Not Parent Is Nothing Then
                Dim b As DataBox = Me.Parent
                Name1 = DataBox.GetNameOf(Name1)
                Name2 = DataBox.GetNameOf(Name2)
                Swap(b.Box(Name1), b.Box(Name2))
            End If
        End Sub
        ''' <summary>
        ''' Moves the later box directly in front of the earlier one in both the XML and the list.
        ''' E.g. with Box1 at 1 and Box2 at 3, Box2 moves to 1, Box1 to 2, and the former item 2 to
        ''' 3. Throws when either box is not in this collection.
        ''' </summary>
        Public Sub Swap(ByVal Box1 As DataBox, ByVal Box2 As DataBox)
            If Not Parent Is Nothing AndAlso Not Box1 Is Box2 Then
                If Contains(Box1) AndAlso Contains(Box2) Then
                    Dim b As DataBox = Parent
                    Dim x1 As XmlElement = Box1.XMLNode
                    Dim x2 As XmlElement = Box2.XMLNode
                    Dim p1 As Integer = Boxes.IndexOf(Box1)
                    Dim p2 As Integer = Boxes.IndexOf(Box2)
                    If p1 < p2 Then
                        b.RootNode.InsertBefore(x2, x1)
                        Boxes.Remove(Box2)
                        Boxes.Insert(p1, Box2)
                    Else
                        b.RootNode.InsertBefore(x1, x2)
                        Boxes.Remove(Box1)
                        Boxes.Insert(p2, Box1)
                    End If
                Else
                    Throw New Exception("The databoxes have not the same parent")
                End If
            End If
        End Sub

        Public Sub Remove(ByVal value As DataBox)
            Remove1(value)
        End Sub
        Public Sub Remove(ByVal Name As String)
            Remove1(Name)
        End Sub
        ''' <summary>
        ''' A box that is found by name and has a parent loses its element (if it sits directly
        ''' under the parent), its list entry and its parent link. A nameless box with no parent is
        ''' only dropped from the list. A name is resolved to its first matching box, which is then
        ''' removed the same way.
        ''' </summary>
        Private Sub Remove1(ByVal value As Object) Implements System.Collections.IList.Remove
            If TypeOf value Is DataBox Then
                Dim Box As DataBox = CType(value, DataBox)
                If GetItemIndex(Box.Name) >= 0 AndAlso Not Box.Parent Is Nothing Then
                    Dim x As XmlNode = value.XMLNode
                    If Not IsNothing(x) AndAlso x.ParentNode Is Parent.RootNode Then
                        Parent.RootNode.RemoveChild(x)
                    End If
                    Boxes.Remove(value)
                    Box.mParent = Nothing
                ElseIf Box.Name = String.Empty AndAlso Box.Parent Is Nothing AndAlso Boxes.Contains(Box) Then
                    'Possibly endles cause of the the Clear procedure above, only used for doubelbox removing
                    Boxes.Remove(Box)
                End If
            ElseIf TypeOf value Is String Then
                Dim s As String = value
                DataBox.GetNameOf(s)
                value = s
                Dim Ix As Integer = Me.GetItemIndex(value)
                If Ix >= 0 Then Remove(Boxes(Ix))
            End If
        End Sub
        ''' <summary>
        ''' The element to remove is found by the box's encoded name, so the first element with that
        ''' name goes.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
            If index >= 0 And index < Boxes.Count Then
                Dim Nm As String = Boxes(index).name
                Dim NN As XmlNode = Parent.RootNode.SelectSingleNode(DataBox.Encode(Nm))
                Me.Parent.RootNode.RemoveChild(NN)
                CType(Boxes.Item(index), DataBox).mParent = Nothing
                Boxes.RemoveAt(index)
            End If

        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
            Get
                Return Boxes.Count
            End Get
        End Property
        Public Function Contains(ByVal value As DataBox) As Boolean
            Return Boxes.Contains(value)
        End Function
        Public Function Contains(ByVal Name As String) As Boolean
            Return GetItemIndex(Name) >= 0
        End Function
        Private Function Contains1(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
            If TypeOf value Is DataBox Then
                Return Boxes.Contains(value)
            ElseIf TypeOf value Is String Then
                Return GetItemIndex(value) >= 0
            End If
        End Function

        Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
            Get
                Return Boxes.IsFixedSize
            End Get
        End Property
        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
            Get
                Return Boxes.IsReadOnly
            End Get
        End Property
        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                Return Boxes.IsSynchronized
            End Get
        End Property

        Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
            Get
                Return Boxes.SyncRoot
            End Get
        End Property


        ''' <summary>
        ''' On the first call, every box still waiting for lazy init is initialized. The flag is set
        ''' before the loop because For Each over Me calls this method again, and that inner call
        ''' must return the plain list enumerator. Errors in the pass are swallowed.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            If Not IsBoxesInitialized Then
                Try
                    IsBoxesInitialized = True
                    For Each b As DataBox In Me
                        If b.NeedInitBox Then
                            b.CheckIfInitialized()
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            Return Boxes.GetEnumerator
        End Function

    End Class
End Class
End Namespace
