' Per-row dictionary holding one Field per table column, keyed by lower-cased name so that name
' lookups ignore case.
Namespace NorlaRix.Files.Csv
	Public Class Fields
		Inherits Dictionary(Of String, IField)
		Implements IFields

		Private mRow As IRow

		Sub New(ByVal Row As IRow)
			mRow = Row
			CreateFields()
		End Sub

		Friend Sub CreateFields()
			' Only columns present when this runs get a Field. Names that differ only in case, or
			' a second run, throw ArgumentException from Dictionary.Add.
			For Each Col As IColumn In Row.Table.Columns.Values
				Dim Fld As Field = New Field(Col, Row)
				Add(Col.Name.ToLower, Fld)
			Next
		End Sub

		Default Public Overloads ReadOnly Property Field(ByVal Name As String) As IField
			Get
				If ContainsKey(Name.ToLower) Then Return MyBase.Item(Name.ToLower) Else Return Nothing
			End Get
		End Property

		Public ReadOnly Property Row As IRow Implements IFields.Row
			Get
				Return mRow
			End Get
		End Property

		Default Public Overloads ReadOnly Property Field(ByVal Index As Integer) As IField
			Get
				Dim J As Integer
				For Each Fld As IField In Values
					If J = Index Then Return Fld
					J += 1
				Next
				Return Nothing
			End Get
		End Property
	End Class
End Namespace
