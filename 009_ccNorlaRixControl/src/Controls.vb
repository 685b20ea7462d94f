''' <summary>
''' Hold a snapshot of a container's direct child controls and reorder it either by tab order or by
''' screen position. FromControl replaces the list contents with the children in their collection
''' order, and nested children are not included. The sort methods then reorder in place through a
''' private comparer whose mode is fixed when it is constructed.
''' </summary>
Public Class Controls : Inherits System.Collections.Generic.List(Of Windows.Forms.Control)

    Public Sub FromControl(ByVal Control As Windows.Forms.Control)
        Clear()

        Dim Item As Windows.Forms.Control
        For Each Item In Control.Controls
            Add(Item)
        Next
    End Sub

    Public Sub SortByTabIndex()
        Sort(New Sorter(Sorter.SortTypes.TabIndex))
    End Sub

    Public Sub SortByLocation()
        Sort(New Sorter(Sorter.SortTypes.Location))
    End Sub

    Private Class Sorter : Inherits System.Collections.Generic.Comparer(Of Windows.Forms.Control)

        Private SortType As SortTypes

        Public Enum SortTypes As Integer
            TabIndex
            Location
        End Enum

        Public Sub New(ByVal SortType As SortTypes)
            Me.SortType = SortType
        End Sub

        ''' <summary>
        ''' Returns 1, -1 or 0 by testing keys in priority order; a tie on one key falls through to
        ''' the next, and a full tie leaves ReturnValue at its default of 0.
        ''' </summary>
        Public Overrides Function Compare(x As Windows.Forms.Control, y As Windows.Forms.Control) As Integer
            Dim ReturnValue As Integer

            Select Case SortType
                ' Tab order first, with Top breaking ties: two controls with TabIndex 3 at Top 40
                ' and Top 10 sort the Top 10 one first.
                Case SortTypes.TabIndex
                    If x.TabIndex > y.TabIndex Then
                        ReturnValue = 1
                    ElseIf x.TabIndex < y.TabIndex Then
                        ReturnValue = -1
                    ElseIf x.Top > y.Top Then
                        ReturnValue = 1
                    ElseIf x.Top < y.Top Then
                        ReturnValue = -1
                    End If

                ' Reading order: Top, then Left, then TabIndex, so controls on the same row sort
                ' left to right.
                Case SortTypes.Location
                    If x.Top > y.Top Then
                        ReturnValue = 1
                    ElseIf x.Top < y.Top Then
                        ReturnValue = -1
                    ElseIf x.Left > y.Left Then
                        ReturnValue = 1
                    ElseIf x.Left < y.Left Then
                        ReturnValue = -1
                    ElseIf x.TabIndex > y.TabIndex Then
                        ReturnValue = 1
                    ElseIf x.TabIndex < y.TabIndex Then
                        ReturnValue = -1
                    End If
            End Select

            Return ReturnValue
        End Function
    End Class
End Class
