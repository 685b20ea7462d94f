' Name-keyed dictionary of one table's columns, with lookups by name or by position that return
' Nothing instead of throwing.
Namespace NorlaRix.Files.Csv
	Public Class Columns
		Inherits Dictionary(Of String, IColumn)
		Implements IColumns


		Friend mTable As ITable
		Public Sub New(ByVal Table As ITable)
			mTable = Table
		End Sub

		Public Function NewCol(ByVal Name As String) As IColumn Implements IColumns.NewCol
			Dim Col As IColumn = New Column(Me, Name)
			' Dictionary.Add throws ArgumentException for a name already present, so names must be
			' unique.
			Add(Name, Col)
			Return Col
		End Function

		Default Public Overloads ReadOnly Property Column(ByVal Name As String) As IColumn
			Get
				If ContainsKey(Name) Then Return MyBase.Item(Name) Else Return Nothing
			End Get
		End Property

		Public ReadOnly Property Table As ITable Implements IColumns.Table
			Get
				Return mTable
			End Get
		End Property

		Default Public Overloads ReadOnly Property Column(ByVal Index As Integer) As IColumn
			Get
				Dim J As Integer
				' Counts up through Values, and a negative or too large Index gives Nothing.
				For Each Col As IColumn In Values
					If J = Index Then Return Col
					J += 1
				Next
				Return Nothing
			End Get
		End Property
	End Class
End Namespace
