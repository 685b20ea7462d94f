' Helpers that grow, shrink or build one-dimensional arrays by copying into new storage, returning
' zero-length arrays instead of Nothing for empty input.
Namespace NorlaRix.Cln
	Public Class Array

		Public Shared Function FromArrayList(Of Type)(ByVal ArrayList As ArrayList) As Type()
			' Elements convert to Type on assignment, so an incompatible element throws
			' InvalidCastException.
			If ArrayList.Count = 0 Then Return EmptyArr(Of Type)()
			Dim Arr(ArrayList.Count - 1) As Type
			For I As Integer = 0 To ArrayList.Count - 1
				Arr(I) = ArrayList(I)
			Next
			Return Arr
		End Function

		Public Shared Function AddString(ByRef Arr() As String, ByVal Element As String) As String()
			Dim Idx As Integer
			' Nothing counts as empty and gives a one-element result, while {"a","b"} grows to
			' three slots; because Arr is ByRef, the caller's variable gets the new array too.
			If Not Arr Is Nothing Then Idx = Arr.Length
			ReDim Preserve Arr(Idx)
			Arr(Idx) = Element
			Return Arr
		End Function

		Private Shared Function Add(ByRef Arr() As Object, ByVal Element As Object) As System.Array
			Dim Idx As Integer
			If Not Arr Is Nothing Then Idx = Arr.Length
			ReDim Preserve Arr(Idx)
			Return Arr
		End Function

		Private Shared Function Remove(ByRef Arr() As System.Array, ByVal Element As Object) As System.Array
			' Only the first match is removed: later elements shift left and the length drops by
			' one.
			Dim Idx As Integer = System.Array.IndexOf(Arr, Element)
			If Idx >= 0 Then
				For I As Integer = Idx To Arr.Length - 2
					Arr(I) = Arr(I + 1)
				Next
				If Arr.Length > 1 Then
					ReDim Preserve Arr(Arr.Length - 2)
				Else
					System.Array.Resize(Arr, 0)
				End If
			End If
			Return Arr
		End Function


		Public Shared Function EmptyArr(Of Type)() As System.Array
			Dim Arr(0) As Type
			' One slot is allocated and then resized away, so the result is a zero-length array.
			System.Array.Resize(Arr, 0)
			Return Arr
		End Function

		Public Shared Function EmptyArr() As System.Array
			Dim Arr(0) As System.Array
			System.Array.Resize(Arr, 0)
			Return Arr
		End Function
	End Class
End Namespace
