Namespace NorlaRix.Cln
''' <summary>
''' Operations with IList items
''' </summary>
Public Module [Do]

    ''' <summary>
    ''' Move Item in Collection
    ''' </summary>
    ''' <param name="Parent">Collection that contains Item</param>
    ''' <param name="Item">Item that will moved (must no be Nothing)</param>
    ''' <param name="IsMoveUp">True or False (Down)</param>
    ''' <returns>New position of Item, if Move was done</returns>
    ''' <remarks>If Item is not in Parent or Item already at the top or bottom, Move is ignored and return value is -1</remarks>
    Public Function MoveItem(Parent As IList, Item As Object, IsMoveUp As Boolean) As Integer
        ' The item is removed and then inserted at the target index. After the removal the
        ' neighbours shift, so that index is its final position. Example: moving index 3 up
        ' inserts it at 2.
        MoveItem = -1
        Dim i As Integer = Parent.IndexOf(Item)
        If IsMoveUp Then
            If i > 0 Then MoveItem = i - 1
        Else
            If i + 1 < Parent.Count Then MoveItem = i + 1
        End If
        If MoveItem >= 0 Then
            Parent.Remove(Item)
            Parent.Insert(MoveItem, Item)
        End If
    End Function
End Module
End Namespace
