' Binds one column to one row and exposes that cell as text or as Boolean, Date, Decimal and
' Integer. Each typed property reads and writes through Value, which applies the column's
' assigner.
Option Compare Text

Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Text

Namespace NorlaRix.Files.Csv
	Public Class Field
		Implements IField

		Private mColumn As IColumn
		Private mRow As IRow

		Friend Sub New(ByVal Column As IColumn, ByVal Row As IRow)
			mColumn = Column
			mRow = Row
		End Sub

		Public ReadOnly Property Column As IColumn Implements IField.Column
			Get
				Return mColumn
			End Get
		End Property

		Public ReadOnly Property Row As IRow Implements IField.Row
			Get
				Return mRow
			End Get
		End Property

		Public Property Value As String Implements IField.Value
			Get
				Dim V As String = Row(Column.Index)
				' Reads pass the cell through FromField and writes go through ToField first, so
				' the row keeps the stored form.
				If mColumn.HasAssigner Then
					V = mColumn.Assigner.FromField(V)
				End If
				Return V
			End Get
			Set(value As String)
				If mColumn.HasAssigner Then
					value = mColumn.Assigner.ToField(value)
				End If
				Row(Column.Index) = value
			End Set
		End Property

		Public Function ToBox() As DataBox Implements IField.ToBox
			Return Nothing
		End Function

		Public Function ToXml() As String Implements IField.ToXml
			Return Nothing
		End Function

		Public Sub FromBox(Box As DataBox) Implements IField.FromBox

		End Sub

		Public Sub FromXml(XmlString As String) Implements IField.FromXml

		End Sub

		Public Function AnsiOf(Text As String) As String Implements IField.AnsiOf
			Return Encoding.AnsiOf(Text)
		End Function

		Public ReadOnly Property Name As String Implements IField.Name
			Get
				Return Column.Name
			End Get
		End Property

		Public Function OemOf(Text As String) As String Implements IField.OemOf
			Return Encoding.OemOf(Text)
		End Function

		Public Property BoolValue As Boolean Implements IField.BoolValue
			Get
				' Val reads leading digits, so "" and "abc" give False and "2x" gives True; the
				' setter writes "1" or "0".
				Return Val(Value) <> 0
			End Get
			Set(value As Boolean)
				If value Then
					Me.Value = "1"
				Else
					Me.Value = "0"
				End If
			End Set
		End Property

		Public Property DateValue As Date Implements IField.DateValue
			Get
				Dim S As String = Value
				' Only numbers strictly between 1000 and 90000 count as OLE Automation dates.
				' Anything else, an empty cell included, reads as Nothing, which the setter writes
				' back as an empty string.
				If IsNumeric(S) AndAlso CDbl(S) > 1000 AndAlso CDbl(S) < 90000 Then
					Return Date.FromOADate(CDbl(S))
				Else
					Return Nothing
				End If
			End Get
			Set(value As Date)
				If value.Equals(Nothing) Then
					Me.Value = ""
				Else
					Me.Value = value.ToOADate.ToString
				End If
			End Set
		End Property

		Public Property DecimalValue As Decimal Implements IField.DecimalValue
			Get
				Dim S As String = Value
				' Under Option Compare Text this is a non-empty test. The separator becomes a
				' period for Val, so with a comma separator ",5" turns into "0.5"; empty or
				' non-numeric text falls through to 0.
				If S > "" Then
					S = S.Replace(Number.DecimalSeparator, ".")
					If S.StartsWith(".") Then S = "0" & S
					If IsNumeric(S) Then Return Val(S)
				End If
			End Get
			Set(value As Decimal)
				Me.Value = value.ToString.Replace(Number.DecimalSeparator, ".")
			End Set
		End Property

		Public Property IntegerValue As Integer Implements IField.IntegerValue
			Get
				' Val's Double is rounded to Integer with banker's rounding, so "2.5" gives 2 and
				' "3.5" gives 4.
				Return Val(Value)
			End Get
			Set(value As Integer)
				Me.Value = value.ToString
			End Set
		End Property
	End Class
End Namespace
