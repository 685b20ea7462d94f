''' <summary>
''' Holds a list of points that can reorder itself row by row, top to bottom and then left to right,
''' by passing a private comparer to the list's built-in sort.
''' </summary>
Public Class Locations : Inherits System.Collections.Generic.List(Of Drawing.Point)

    ''' <summary>
    ''' Sorts by Y, then X, so (5,10) comes before (0,20). Equal points compare as 0.
    ''' </summary>
    Public Sub SortByYX()
        Sort(New Sorter)
    End Sub

    Private Class Sorter : Inherits Generic.Comparer(Of Drawing.Point)
        Public Overrides Function Compare(x As Point, y As Point) As Integer
            Dim ReturnValue As Integer

            If x.Y > y.Y Then
                ReturnValue = 1
            ElseIf x.Y < y.Y Then
                ReturnValue = -1
            ElseIf x.X > y.X Then
                ReturnValue = 1
            ElseIf x.X < y.X Then
                ReturnValue = -1
            End If

            Return ReturnValue
        End Function
    End Class
End Class
