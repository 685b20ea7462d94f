' Keeps one CSV row as a raw string array indexed by column position, plus a lazily built field
' collection that reads and writes through the indexer.
Imports cc.NorlaRix.Data

Namespace NorlaRix.Files.Csv
	Public Class Row
		Implements IRow

		Private mTable As ITable
		Private mFields As IFields

		' Ist nothing bei einer neuen Zeile, die noch nicht geschrieben wurde:
		Private mData As String()

		Sub New(ByVal Table As ITable)
			mTable = Table
		End Sub

		Sub New(ByVal Table As ITable, ByVal Data As String())
			mTable = Table
			mData = Data
		End Sub

		Public ReadOnly Property Fields As IFields Implements IRow.Fields
			Get
				' Built on first access, so it covers the columns the table has at that moment.
				If mFields Is Nothing Then mFields = New Fields(Me)
				Return mFields
			End Get
		End Property

		Public ReadOnly Property Table As ITable Implements IRow.Table
			Get
				Return mTable
			End Get
		End Property

		Public Sub FromBox(Box As DataBox) Implements IRow.FromBox

		End Sub

		Public Sub FromXml(XmlString As String) Implements IRow.FromXml

		End Sub

		Public Function ToBox() As DataBox Implements IRow.ToBox
			Return Nothing
		End Function

		Public Function ToXml() As String Implements IRow.ToXml
			Return Nothing
		End Function

		Public Property Data() As String() Implements IRow.Data
			Set(value As String())
				mData = value
			End Set
			Get
				Return mData
			End Get
		End Property


		Default Public Property ValueOf(Index As Integer) As String Implements IRow.ValueOf
			Get
				' A missing array or an index past its end both give String.Empty.
				If Data Is Nothing Then Return String.Empty
				If Data.Length > Index Then Return Data(Index)
				Return String.Empty
			End Get
			Set(value As String)
				If mData Is Nothing Then mData = New String() {}
				' ReDim Preserve grows the array to Index + 1. With two values, setting index 4
				' leaves slots 2 and 3 as Nothing, and the getter then returns Nothing for them
				' rather than String.Empty.
				If Me.Data.Length <= Index Then ReDim Preserve mData(Index)
				Me.Data(Index) = value
			End Set
		End Property

	End Class
End Namespace
