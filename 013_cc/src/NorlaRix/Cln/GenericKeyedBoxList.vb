' Keeps keyed items in step with the child boxes of one DataBox, naming each box with the item's
' prefix followed by its key. Names therefore do not change when other items are added or removed,
' and no renaming is needed. Option Compare Text makes every key comparison here case-insensitive,
' so "a1" and "A1" are the same key. Lookups by key scan the list in order, and the class also
' serves as its own enumerator through mEnumerator.
Option Compare Text

Namespace NorlaRix.Cln
Public Class GenericKeyedBoxList(Of T As IKeyedBoxListItem)
    Implements IKeyedBoxList(Of T)

    Private List As New Generic.List(Of T)

    Private mBox As Data.DataBox
    Public Sub New()
        MyBase.New()
        mBox = New Data.DataBox("GenericKeyedBoxList")
    End Sub
    Public Sub New(Box As Data.DataBox)
        MyBase.New()
        mBox = Box
        For Each b As Data.DataBox In Box.Boxes
            Dim i As T = [Class].Activator.NewInstance(Of T)(Nothing)
            Dim str As String = b.Name
            Dim k As String = str
            ' The key is the box name minus as many leading characters as the prefix has: prefix
            ' "Col" and box "Col7" give key "7". Those characters are not compared with the
            ' prefix, and when the prefix is empty or not shorter than the name, the whole name is
            ' the key.
            If i.NamePrefix > "" AndAlso (i.NamePrefix.Length < str.Length) Then k = str.Substring(i.NamePrefix.Length, str.Length - i.NamePrefix.Length)
            i.Key = k
            i.Box = b
            List.Add(i)
        Next
    End Sub

    Public ReadOnly Property Box As Data.DataBox
        Get
            Return mBox
        End Get
    End Property

    Public Sub Add(Item As T) Implements IKeyedBoxList(Of T).Add
        Dim bn As String = Item.NamePrefix & Item.Key
        ' When the item's box already has a parent, Parent(bn) holds and the item's box is empty,
        ' the item takes over the parent's box named bn instead of renaming its own.
        If Item.Box.Parent IsNot Nothing AndAlso Item.Box.Parent(bn) AndAlso Item.Box.IsEmpty Then
            Item.Box = Item.Box.Parent.Box(bn)
        Else
            Item.Box.Name = bn
        End If
        ' A non-empty KeyName gets an empty value written into the box.
        If Item.KeyName > "" Then Item.Box.Value(Item.KeyName) = String.Empty
        ' Keys are not checked for duplicates here.
        Box.Add(Item.Box)
        List.Add(Item)
    End Sub

    Public Function AsReadOnly() As ObjectModel.ReadOnlyCollection(Of T) Implements IKeyedBoxList(Of T).AsReadOnly
        Return List.AsReadOnly()
    End Function

    Public Sub Clear() Implements IKeyedBoxList(Of T).Clear
        List.Clear()
        Box.Boxes.Clear()
    End Sub

    Public Function Contains(item As T) As Boolean Implements IKeyedBoxList(Of T).Contains
        Return List.Contains(item)
    End Function

    ''' <summary>
    ''' Returns the default False when no item matches.
    ''' </summary>
    Public Function ContainsKey(Key As String) As Boolean Implements IKeyedBoxList(Of T).ContainsKey
        For Each i As T In List
            If i.Key = Key Then Return True
        Next
    End Function
    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    Public Function GetEnumerator() As Generic.List(Of T).Enumerator Implements IKeyedBoxList(Of T).GetEnumerator
        Return List.GetEnumerator()
    End Function

    Public Function IndexOf(item As T) As Integer Implements IKeyedBoxList(Of T).IndexOf
        Return List.IndexOf(item)
    End Function

    Default Public Property Item(Index As Integer) As T
        Get
            Return List.Item(Index)
        End Get
        Set(value As T)
            If value Is Nothing Then
                RemoveAt(Index)
            Else
                ' The replacement box is appended at the end of the container's children, while
                ' the item keeps position Index in the list.
                Box.Boxes.Remove(List(Index).Box)
                value.Box.Name = value.NamePrefix & value.Key
                Box.Add(value.Box)
                List(Index) = value
            End If
        End Set
    End Property

    Default Public Property Item(Key As String) As T
        Get
            For Each i As T In List
                If i.Key = Key Then Return i
            Next
            ' Reading a missing key throws rather than returning Nothing.
            Throw New Exception("Key not present in GenericKeyedBoxList")
        End Get
        Set(value As T)
            For Each i As T In List
                If i.Key = Key Then
                    Item(IndexOf(i)) = value
                    Exit Property
                End If
            Next
            Dim np As String = ""
            ' Any non-zero count is True; the message carries the first item's prefix, or nothing
            ' for an empty list.
            If Count Then
                np = CType(Item(0), IKeyedBoxListItem).NamePrefix
            End If
            Throw New Exception("Key not present in GenericKeyedBoxList of Item " & np)
        End Set
    End Property

    Public Function Remove(item As T) As Boolean Implements IKeyedBoxList(Of T).Remove
        Box.Boxes.Remove(item.Box)
        Return List.Remove(item)
    End Function

    Public Sub RemoveAt(index As Integer) Implements IKeyedBoxList(Of T).RemoveAt
        Box.Boxes.Remove(Item(index).Box)
        List.RemoveAt(index)
    End Sub

    Public Function ToArray() As T() Implements IKeyedBoxList(Of T).ToArray
        Return List.ToArray()
    End Function

    Public Function Save() As Boolean Implements IKeyedBoxList(Of T).Save
        Return Box.SaveToFile()
    End Function

    Public Function Save(FileName As String) As Boolean Implements IKeyedBoxList(Of T).Save
        Return Box.SaveToFile(FileName)
    End Function

    ''' <summary>
    ''' Created on the first MoveNext; Current returns Nothing until then, and Reset discards it so
    ''' the next MoveNext starts again. Changing the list while it is in use makes the List
    ''' enumerator throw on its next MoveNext.
    ''' </summary>
    Private mEnumerator As IEnumerator(Of T)

    Public ReadOnly Property Current As T Implements IEnumerator(Of T).Current
        Get
            If mEnumerator Is Nothing Then Return Nothing
            Return mEnumerator.Current
        End Get
    End Property
    Private ReadOnly Property System_Collections_IEnumerator_Current As Object Implements IEnumerator.Current
        Get
            Return Current
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        If mEnumerator Is Nothing Then mEnumerator = List.GetEnumerator()
        Return mEnumerator.MoveNext()
    End Function

    Private Sub System_Collections_IEnumerator_Reset() Implements IEnumerator.Reset
        mEnumerator = Nothing
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                List.GetEnumerator.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
