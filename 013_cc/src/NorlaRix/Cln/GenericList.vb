' Wraps a List(Of T) and raises a specific event for each add, insert, assignment, removal, clear
' or sort, followed by Changed, so subscribers can track either the kind of edit or just that one
' happened. The object also acts as its own enumerator: MoveNext lazily opens one shared
' enumerator over the list, Current reads it and Reset discards it, so only one such pass runs at
' a time. GetEnumerator instead hands out an independent List enumerator for For Each.
Imports System.Collections.ObjectModel

Namespace NorlaRix.Cln
	Public Class GenericList(Of T)
		Implements IGenericList(Of T)

		Dim List As List(Of T) = New List(Of T)
		Dim disposedValue As Boolean = False        ' Dient zur Erkennung redundanter Aufrufe.
		''' <summary>
		''' Cursor shared by MoveNext, Current and Reset; it stays Nothing until the first MoveNext.
		''' </summary>
		Dim mEnumerator As IEnumerator(Of T) = Nothing

		Public Sub Add(Item As T) Implements IGenericList(Of T).Add
			List.Add(Item)
			RaiseEvent ItemAdded(Me, New GenericListEventArgs(Of T)(Item))
			RaiseEvent Changed(Me, New EventArgs)
		End Sub

		Public Sub Insert(Index As Integer, Item As T) Implements IGenericList(Of T).Insert
			List.Insert(Index, Item)
			' Insert raises ItemAdded just like Add, so handlers get the item but not its
			' position.
			RaiseEvent ItemAdded(Me, New GenericListEventArgs(Of T)(Item))
			RaiseEvent Changed(Me, New EventArgs)
		End Sub

		Public Function AsReadOnly() As ReadOnlyCollection(Of T) Implements IGenericList(Of T).AsReadOnly
			Return List.AsReadOnly
		End Function

		Public Sub Clear() Implements IGenericList(Of T).Clear
			List.Clear()
			RaiseEvent Cleared(Me, New EventArgs)
			RaiseEvent Changed(Me, New EventArgs)
		End Sub

		Public Function Contains(Item As T) As Boolean Implements IGenericList(Of T).Contains
			Return List.Contains(Item)
		End Function

		Public ReadOnly Property Count As Integer
			Get
				Return List.Count
			End Get
		End Property

		Public Shadows Function GetEnumerator() As List(Of T).Enumerator Implements IGenericList(Of T).GetEnumerator
			Return List.GetEnumerator
		End Function

		Public Function IndexOf(Item As T) As Integer Implements IGenericList(Of T).IndexOf
			Return List.IndexOf(Item)
		End Function

		Default Public Property Item(Index As Integer) As T
			Get
				Return List.Item(Index)
			End Get
			Set(value As T)
				List.Item(Index) = value
				' ItemAssigned carries the new value, and the replaced one is not passed on.
				RaiseEvent ItemAssigned(Me, New GenericListEventArgs(Of T)(value))
				RaiseEvent Changed(Me, New EventArgs)
			End Set
		End Property

		Public Function Remove(Item As T) As Boolean Implements IGenericList(Of T).Remove
			' An absent item raises nothing and returns False, and only the first equal item is
			' removed.
			If List.Remove(Item) Then
				RaiseEvent ItemRemoved(Me, New GenericListEventArgs(Of T)(Item))
				RaiseEvent Changed(Me, New EventArgs)
				Return True
			End If
		End Function

		Public Sub RemoveAt(Index As Integer) Implements IGenericList(Of T).RemoveAt
			' The item is read before removal so that ItemRemoved can carry it; an out-of-range
			' Index throws before any event is raised.
			Dim Item As T = List.Item(Index)
			List.RemoveAt(Index)
			RaiseEvent ItemRemoved(Me, New GenericListEventArgs(Of T)(Item))
			RaiseEvent Changed(Me, New EventArgs)
		End Sub

		Public Sub Sort() Implements IGenericList(Of T).Sort
			' Without a comparer, List.Sort throws InvalidOperationException when T has no default
			' comparison.
			List.Sort()
			RaiseEvent Sorted(Me, New EventArgs)
			RaiseEvent Changed(Me, New EventArgs)
		End Sub

		Public Sub Sort(Comparer As IComparer(Of T)) Implements IGenericList(Of T).Sort
			List.Sort(Comparer)
			RaiseEvent Sorted(Me, New EventArgs)
			RaiseEvent Changed(Me, New EventArgs)
		End Sub

		Public Function ToArray() As T() Implements IGenericList(Of T).ToArray
			Return List.ToArray
		End Function

		Public ReadOnly Property Current As T Implements IEnumerator(Of T).Current
			Get
				' Before the first MoveNext, or after Reset, this gives the default of T.
				If mEnumerator Is Nothing Then Return Nothing
				Return mEnumerator.Current
			End Get
		End Property

		Private ReadOnly Property IEnumerator_Current As Object Implements IEnumerator.Current
			Get
				Return Current
			End Get
		End Property

		Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
			' Changing the list between MoveNext calls makes the List enumerator throw
			' InvalidOperationException on the next call.
			If mEnumerator Is Nothing Then mEnumerator = List.GetEnumerator
			Return mEnumerator.MoveNext
		End Function

		Private Sub Reset() Implements IEnumerator.Reset
			mEnumerator = Nothing
		End Sub

		' IDisposable
		Protected Overridable Sub Dispose(disposing As Boolean)
			' disposedValue makes later calls skip the cleanup block.
			If Not Me.disposedValue Then
				If disposing Then
					List.GetEnumerator.Dispose()
				End If
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Public Event ItemAdded As IGenericList(Of T).ItemAddedEventHandler Implements IGenericList(Of T).ItemAdded

		Public Sub DoChanged(ByVal e As EventArgs)
			Try
				' Handler exceptions stop here and go to Msg with this method's label instead of
				' reaching the caller, which the other raise sites do not do.
				RaiseEvent Changed(Me, e)
			Catch ex As Exception
				cc.[Do].Msg("GenericList.DoChanged", ex)
			End Try
		End Sub

		Public Event Cleared As IGenericList(Of T).ClearedEventHandler Implements IGenericList(Of T).Cleared

		Public Event ItemAssigned As IGenericList(Of T).ItemAssignedEventHandler Implements IGenericList(Of T).ItemAssigned

		Public Event ItemRemoved As IGenericList(Of T).ItemRemovedEventHandler Implements IGenericList(Of T).ItemRemoved

		Public Event Sorted As IGenericList(Of T).SortedEventHandler Implements IGenericList(Of T).Sorted

		Public Event Changed As IGenericList(Of T).ChangedEventHandler Implements IGenericList(Of T).Changed

	End Class

	Public Class GenericListEventArgs(Of T)
		Inherits EventArgs

		Private mItem As T

		Sub New(ByVal Item As T)
			mItem = Item
		End Sub

		Public ReadOnly Property Item As T
			Get
				Return mItem
			End Get
		End Property
	End Class
End Namespace
