' Keeps a list of items in step with the child boxes of one DataBox, so saving the box saves the
' list. Each item's box is named with its prefix followed by its current index, and removals and
' replacements rename all boxes so the numbers stay contiguous. Loading from a box creates one
' item per child box. The class also acts as its own enumerator through mPosition, separate from
' the List enumerator that GetEnumerator returns.
Namespace NorlaRix.Cln
Public Class GenericBoxList(Of T As IBoxListItem)
    Implements IBoxList(Of T)

    Private List As New List(Of T)
    ''' <summary>
    ''' -1 means before the first item; Current indexes the list directly, so reading it before
    ''' MoveNext or after the end throws.
    ''' </summary>
    Private mPosition As Integer = -1

    Private mBox As Data.DataBox
    Public Sub New()
        MyBase.New()
        mBox = New Data.DataBox("GenericBoxList")
    End Sub
    Public Sub New(Box As Data.DataBox)
        MyBase.New()
        mBox = Box
        For Each b As Data.DataBox In Box.Boxes
            ' Each child box becomes a new T, created by Activator and bound to that box.
            Dim i As T = [Class].Activator.NewInstance(Of T)(Nothing)
            i.Box = b
            List.Add(i)
        Next
        ' Replaces the loaded names with prefix plus index.
        RenameBoxes()
    End Sub

    Private Sub RenameBoxes()
        For Each _Item As T In List
            _Item.Box.Name = BoxNameOf(_Item)
        Next
    End Sub
    ''' <summary>
    ''' Example: prefix "Row" at index 2 gives "Row2". IndexOf finds the first equal item, so an
    ''' item added twice gets the name of its first position.
    ''' </summary>
    Private Function BoxNameOf(Item As T) As String
        Return Item.NamePrefix & List.IndexOf(Item)
    End Function

    Public ReadOnly Property Box As Data.DataBox
        Get
            Return mBox
        End Get
    End Property

    Public Sub Add(Item As T) Implements IBoxList(Of T).Add
        List.Add(Item)
        ' Named after List.Add so that the index is the new last position.
        Item.Box.Name = BoxNameOf(Item)
        Box.Add(Item.Box)
    End Sub

    Public Function AsReadOnly() As ObjectModel.ReadOnlyCollection(Of T) Implements IBoxList(Of T).AsReadOnly
        Return List.AsReadOnly()
    End Function

    Public Sub Clear() Implements IBoxList(Of T).Clear
        List.Clear()
        Box.Boxes.Clear()
    End Sub

    Public Function Contains(item As T) As Boolean Implements IBoxList(Of T).Contains
        Return List.Contains(item)
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    Public Function GetEnumerator() As Generic.List(Of T).Enumerator Implements IBoxList(Of T).GetEnumerator
        Return List.GetEnumerator()
    End Function

    Public Function IndexOf(item As T) As Integer Implements IBoxList(Of T).IndexOf
        Return List.IndexOf(item)
    End Function

    Default Public Property Item(Index As Integer) As T
        Get
            Return List(Index)
        End Get
        Set(value As T)
            ' Assigning Nothing removes the entry; otherwise the old box is taken out and the new
            ' one is inserted at the same position before all boxes are renamed.
            If value Is Nothing Then
                RemoveAt(Index)
            Else
                Box.Boxes.Remove(List(Index).Box)
                List(Index) = value
                Box.Insert(Index, value.Box)
                RenameBoxes()
            End If
        End Set
    End Property

    Public Function Remove(item As T) As Boolean Implements IBoxList(Of T).Remove
        ' The box is removed from the container even if the item is not in the list, and a missing
        ' item returns the default False. Example: removing Row0 of three renames the rest to Row0
        ' and Row1.
        Box.Boxes.Remove(item.Box)
        If List.Remove(item) Then
            RenameBoxes()
            Return True
        End If
    End Function

    Public Sub RemoveAt(index As Integer) Implements IBoxList(Of T).RemoveAt
        ' The item is read before List.RemoveAt so that its box can still be found.
        Box.Boxes.Remove(Item(index).Box)
        List.RemoveAt(index)
        RenameBoxes()
    End Sub

    Public Function ToArray() As T() Implements IBoxList(Of T).ToArray
        Return List.ToArray()
    End Function

    Public Function Save() As Boolean Implements IBoxList(Of T).Save
        Return Box.SaveToFile()
    End Function

    Public Function Save(FileName As String) As Boolean Implements IBoxList(Of T).Save
        Return Box.SaveToFile(FileName)
    End Function

    Public ReadOnly Property Current As T Implements IEnumerator(Of T).Current
        Get
            Return List(mPosition)
        End Get
    End Property
    Private ReadOnly Property System_Collections_IEnumerator_Current As Object Implements IEnumerator.Current
        Get
            Return Current
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        ' Nothing resets the position at the end; only IEnumerator.Reset returns it to -1.
        mPosition += 1
        Return mPosition < List.Count
    End Function

    Private Sub System_Collections_IEnumerator_Reset() Implements IEnumerator.Reset
        mPosition = -1
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                List.GetEnumerator().Dispose()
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
