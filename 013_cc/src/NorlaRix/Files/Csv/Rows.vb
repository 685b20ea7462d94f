' List of the rows that belong to one table.
Namespace NorlaRix.Files.Csv
	Public Class Rows
		Inherits List(Of IRow)
		Implements IRows

		Friend mTable As ITable
		Public Sub New(ByVal Table As ITable)
			mTable = Table
		End Sub

		Default Public Overloads ReadOnly Property Row(ByVal Index As Integer) As IRow
			Get
				' Past the end gives Nothing, while a negative index still reaches Item and throws
				' ArgumentOutOfRangeException.
				If Count > Index Then Return Me.Item(Index) Else Return Nothing
			End Get
		End Property


		Public ReadOnly Property Table As ITable Implements IRows.Table
			Get
				Return mTable
			End Get
		End Property
	End Class
End Namespace
