' A field of a Random row, tied to its column, with a string value and boolean, integer, long and
' decimal views of it. It also has ZeroValue and UpperValue string forms, AnsiOf and OemOf text
' methods, and conversion to and from XML and a DataBox.
Namespace NorlaRix.Files.Random

   Public Interface IField
      ReadOnly Property Name() As String
      ReadOnly Property Column() As IColumn
      ReadOnly Property Row() As IRow

      Property Value() As String
      Property BoolValue() As Boolean
      Property ZeroValue() As String
      Property UpperValue() As String
      Property IntegerValue() As Integer
      Property LongValue() As Long
      Property DecimalValue() As Decimal

      Function AnsiOf(Text As String) As String
      Function OemOf(Text As String) As String

      Function ToXml() As String
      Sub FromXml(XmlString As String)

      Function ToBox() As Data.DataBox
      Sub FromBox(Box As Data.DataBox)
   End Interface

End Namespace
