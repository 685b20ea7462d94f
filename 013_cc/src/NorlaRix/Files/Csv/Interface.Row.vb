' A CSV row in a table, with its fields, its raw values as a string array and through an index,
' and conversion to and from XML and a DataBox.
Namespace NorlaRix.Files.Csv

   Public Interface IRow

      ReadOnly Property Table() As ITable

      ReadOnly Property Fields() As IFields

      Property Data() As String()
      Default Property ValueOf(Index As Integer) As String

      Function ToXml() As String
      Sub FromXml(XmlString As String)

      Function ToBox() As NorlaRix.Data.DataBox
      Sub FromBox(Box As NorlaRix.Data.DataBox)

   End Interface

End Namespace
