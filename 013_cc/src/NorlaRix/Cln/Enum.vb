' Converts between an enum type and its names in four ways: it parses a name to a value, lists the
' names with or without one excluded, finds a value's position among the names, and lists all the
' values.
Option Compare Text

Imports System.Collections.ObjectModel

Namespace NorlaRix.Cln
	Public Class [Enum]

		Public Shared Function From(Of Type)(Item As String) As Type
			' A name that fails to parse falls out of the Try and returns the default of Type.
			Try
				Return CType(System.Enum.Parse(GetType(Type), Item), Type)
			Catch ex As Exception
			End Try
		End Function

		Public Shared Function [To](Of Type)(Exclude As String) As String()
			Dim Arr As String() = System.Enum.GetNames(GetType(Type))
			Dim A(Arr.Length - 1) As String
			Dim I As Int16
			For Each S As String In Arr
				' Option Compare Text makes this test case-insensitive, and each skipped match
				' shrinks A by one so the filled slots line up with its length.
				If S <> Exclude Then
					A(I) = S
					I += 1
				Else
					If A.Length > 1 Then
						ReDim Preserve A(A.Length - 2)
					End If
				End If
			Next
			Return A
		End Function

		Public Shared Function [To](Of Type)() As String()
			Return System.Enum.GetNames(GetType(Type))
		End Function

		Public Shared Function IndexOf(Of Type)(Item As Type) As Integer
			Dim I As Integer
			Dim A As String() = System.Enum.GetNames(GetType(Type))
			For Each S As String In A
				' String.Equals is ordinal, so unlike To this match is case-sensitive.
				If S.Equals(Item.ToString) Then Return I
				I += 1
			Next
			Return -1
		End Function

		Public Shared Function Items(Of Type)() As ReadOnlyCollection(Of Type)
			Dim L As New List(Of Type)
			For Each I As Type In System.Enum.GetValues(GetType(Type))
				L.Add(I)
			Next
			Return L.AsReadOnly
		End Function
	End Class
End Namespace
