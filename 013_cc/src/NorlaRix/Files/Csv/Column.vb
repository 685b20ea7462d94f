' Describes one CSV column: its name, a Text value, its owning collection, and an optional
' assigner that converts values between stored cell text and what callers see. Its position, found
' by scanning the collection, is the index rows use for its cell.
Option Compare Text

Imports cc.NorlaRix.Data

Namespace NorlaRix.Files.Csv
	Public Class Column
		Implements IColumn

		Private mAssigner As IFieldAssigner(Of String, Object)
		Private mHasAssigner As Boolean
		Private mName As String
		Private mText As String
		Private mColumns As IColumns

		Sub New(ByVal Columns As IColumns, ByVal Name As String)
			mColumns = Columns
			Me.Name = Name
		End Sub

		Sub New(ByVal Columns As IColumns)
			mColumns = Columns
		End Sub

		Public Property Assigner As IFieldAssigner(Of String, Object) Implements IColumn.Assigner
			Set(value As IFieldAssigner(Of String, Object))
				mAssigner = value
				' HasAssigner is cached here so Field can test it on every read and write, and
				' assigning Nothing clears it.
				mHasAssigner = Not IsNothing(value)
			End Set
			Get
				Return mAssigner
			End Get
		End Property

		Public ReadOnly Property HasAssigner As Boolean Implements IColumn.HasAssigner
			Get
				Return mHasAssigner
			End Get
		End Property

		Public Property Name As String Implements IColumn.Name
			Set(value As String)
				mName = value
			End Set
			Get
				Return mName
			End Get
		End Property

		Public Property Text As String Implements IColumn.Text
			Set(value As String)
				mText = value
			End Set
			Get
				Return mText
			End Get
		End Property

		Public ReadOnly Property Columns As IColumns Implements IColumn.Columns
			Get
				Return mColumns
			End Get
		End Property

		Public Sub FromBox(Box As DataBox) Implements IColumn.FromBox

		End Sub

		Public Sub FromXml(XmlString As String) Implements IColumn.FromXml
			Dim Box As New DataBox("Box")
			Box.FromXml(XmlString)
			FromBox(Box)
		End Sub

		Public Function ToBox() As DataBox Implements IColumn.ToBox
			' The box is built from Name alone; Text and the assigner are not included.
			Return New DataBox(Name)
		End Function

		Public Function ToXml() As String Implements IColumn.ToXml
			Return ToBox.ToXml
		End Function

		Public ReadOnly Property Index As Integer Implements IColumn.Index
			Get
				Dim I As Integer
				' Counts through Columns.Values until a name matches, case-insensitively under
				' Option Compare Text, giving -1 when none does; the count is the position in the
				' dictionary's enumeration order.
				For Each Col As IColumn In Columns.Values
					If Col.Name = Name Then Return I
					I += 1
				Next
				Return -1
			End Get
		End Property
	End Class
End Namespace
