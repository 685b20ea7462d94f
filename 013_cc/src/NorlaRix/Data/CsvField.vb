Option Compare Text

Namespace NorlaRix.Data
	''' <summary>This class represents a field of CsvRow</summary>
	Public Class CsvField
		Public ReadOnly Row As CsvRow
		Public ReadOnly Index As Integer

		Friend Sub New(ByVal Row As CsvRow, ByVal Index As Integer)
			Me.Row = Row
			Me.Index = Index
		End Sub

		''' <summary>Returns true if field is empty</summary>
		Public ReadOnly Property IsEmpty() As Boolean
			Get
				Return Row.TextValue(Index) = ""
			End Get
		End Property

		''' <summary>Gets/Sets the text value of field (direct access)</summary>
		Public Property TextValue() As String
			Get
				Return Row.TextValue(Index)
			End Get
			Set(ByVal Value As String)
				' Double quotes become single quotes, so a stored value never holds a quote
				' character. Nothing and empty text are passed through unchanged.
				If Value > "" AndAlso Value.IndexOf(""""c) >= 0 Then Value = Value.Replace("""", "'")
				Row.TextValue(Index) = Value
			End Set
		End Property

		''' <summary>Returns the text value of field or <paramref name="DefaultValue"/> if empty</summary>
		Public ReadOnly Property TextValue(ByVal DefaultValue As String) As String
			Get
				Return Row.TextValue(Index, DefaultValue)
			End Get
		End Property

		''' <summary>Gets/Sets date value of field</summary>
		Public Property DateValue() As Date
			Get
				Dim ref As String = TextValue
				If ref = "" Then Return Date.MinValue
				' Text whose leading number is above 9000 is read as an OLE Automation date
				' serial, with any fraction giving the time of day.
				If Val(ref) > 9000 Then Return Date.FromOADate(Val(ref))

				If Microsoft.VisualBasic.IsDate(ref) Then
					Try
						' Date and time are parsed separately and added, because TimeValue gives a
						' time on day one whose ticks equal the time of day.
						Dim d As Date = Microsoft.VisualBasic.DateValue(ref)
						Dim t As Date = Microsoft.VisualBasic.TimeValue(ref)
						Return d.AddTicks(t.Ticks)
					Catch ex As Exception
					End Try
				End If

				' Empty or unparseable text gives Date.MinValue, which callers treat as no date.
				Return Date.MinValue
			End Get
			Set(ByVal Value As Date)
				Row.DateValue(Index) = Value
			End Set
		End Property

		''' <summary>Gets/Sets an integer value of field</summary>
		Public Property IntegerValue() As Integer
			Get
				Return Row.IntegerValue(Index)
			End Get
			Set(ByVal Value As Integer)
				Row.IntegerValue(Index) = Value
			End Set
		End Property

		''' <summary>Gets/Sets a long value of field</summary>
		Public Property LongValue() As Long
			Get
				Return Row.LongValue(Index)
			End Get
			Set(ByVal Value As Long)
				Row.LongValue(Index) = Value
			End Set
		End Property

		''' <summary>Gets/Sets a decimal value of field</summary>
		Public Property DecimalValue() As Decimal
			Get
				Return Row.DecimalValue(Index)
			End Get
			Set(ByVal Value As Decimal)
				Row.DecimalValue(Index) = Value
			End Set
		End Property

		''' <summary>Gets/Sets a boolean value of field</summary>
		Public Property BooleanValue() As Boolean
			Get
				Return Row.BooleanValue(Index)
			End Get
			Set(ByVal Value As Boolean)
				Row.BooleanValue(Index) = Value
			End Set
		End Property

		''' <summary>Writes the value of field into the indexed column of a DataRow, converted to the column type</summary>
		Public Sub ToAdo(ByVal Row As DataRow, ByVal ColumnIndex As Integer)
			ToAdo(Row, Row.Table.Columns(ColumnIndex))
		End Sub

		''' <summary>Writes the value of field into the named column of a DataRow, converted to the column type</summary>
		Public Sub ToAdo(ByVal Row As DataRow, ByVal FieldName As String)
			ToAdo(Row, Row.Table.Columns(FieldName))
		End Sub

		''' <summary>Writes the value of field into the given column of a DataRow, converted to the column type</summary>
		Public Sub ToAdo(ByVal Row As DataRow, ByVal Column As DataColumn)
			Dim FieldName As String = Column.ColumnName

			' An empty field becomes DBNull only when the column allows nulls and its DefaultValue
			' is Nothing or DBNull. Otherwise it goes through the type conversion below.
			If Me.IsEmpty AndAlso Column.AllowDBNull AndAlso (Column.DefaultValue Is Nothing OrElse Column.DefaultValue Is System.DBNull.Value) Then
				Row.Item(FieldName) = System.DBNull.Value
				Exit Sub
			End If

			' Columns are matched by short type name. Any type not listed throws.
			Select Case Column.DataType.Name
				Case "String"
					Dim ref As String = TextValue

					' Text is cut to MaxLength when the column sets one, e.g. MaxLength 5 turns
					' "abcdefg" into "abcde".
					If Column.MaxLength > 0 AndAlso ref.Length > Column.MaxLength Then
						Row.Item(FieldName) = ref.Substring(0, Column.MaxLength)
					Else
						Row.Item(FieldName) = ref
					End If
				Case "Int32"
					Row.Item(FieldName) = IntegerValue
				Case "Decimal"
					Row.Item(FieldName) = DecimalValue
				Case "Boolean"
					Row.Item(FieldName) = BooleanValue
				Case "DateTime"
					' A field with no readable date is stored as DBNull.
					If DateValue.Equals(Date.MinValue) Then
						Row.Item(FieldName) = DBNull.Value
					Else
						Row.Item(FieldName) = DateValue
					End If
				Case "Double"
					Row.Item(FieldName) = DecimalValue
				Case "Int64"
					Row.Item(FieldName) = LongValue
				Case Else
					Throw New Exception("Type not supported in column '" & Column.ColumnName & "': " & Column.DataType.FullName)
			End Select
		End Sub

	End Class
End Namespace
