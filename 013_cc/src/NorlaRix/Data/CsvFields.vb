Namespace NorlaRix.Data
	''' <summary>This class represents a collection of CsvField</summary>
	Public Class CsvFields
		Inherits List(Of CsvField)

		Public ReadOnly Row As CsvRow

		Public Sub New(ByVal Row As CsvRow)
			Me.Row = Row
			Dim index As Integer
			' Field indexes follow the order of Row.TextFields, starting at 0.
			For Each value As String In Row.TextFields
				Dim f As New CsvField(Row, index)
				MyBase.Add(f)
				index += 1
			Next
		End Sub

		''' <summary>Creates empty fields according to the header row. Returns the number of created fields</summary>
		Public Function CreateFields() As Integer
			Const EmptyText As String = ""

			Dim index As Integer

			'I use the header as reference for the number of fields
			If Row.CsvFile.Rows.Count <> 0 Then
				For Each field As CsvField In Row.CsvFile.Rows.Item(0).Fields
					Row.Add(EmptyText)
					index += 1
				Next
			End If

			Return index
		End Function
	End Class
End Namespace
