' One CSV cell, tied to its column and row, with a string value and decimal, date, integer and
' boolean views of it. It adds AnsiOf and OemOf text methods and conversion to and from XML and a
' DataBox.
Namespace NorlaRix.Files.Csv

   Public Interface IField
      ReadOnly Property Name() As String
      ReadOnly Property Column() As IColumn
      ReadOnly Property Row() As IRow

      Property Value As String
      Property DecimalValue As Decimal
      Property DateValue As Date
      Property IntegerValue As Integer
      Property BoolValue As Boolean

      Function AnsiOf(Text As String) As String
      Function OemOf(Text As String) As String

      Function ToXml() As String
      Sub FromXml(XmlString As String)

      Function ToBox() As Data.DataBox
      Sub FromBox(Box As Data.DataBox)
   End Interface

End Namespace
