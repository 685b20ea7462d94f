' A named CSV column with display text, its index within IColumns, an optional string-to-object
' assigner, and conversion to and from XML and a DataBox.
Namespace NorlaRix.Files.Csv

   Public Interface IColumn

      Property Name() As String
      Property Text() As String
      ReadOnly Property Index() As Integer
      ReadOnly Property Columns() As IColumns
      ReadOnly Property HasAssigner() As Boolean
      Property Assigner() As IFieldAssigner(Of String, Object)

      Function ToXml() As String
      Sub FromXml(XmlString As String)

      Function ToBox() As Data.DataBox
      Sub FromBox(Box As Data.DataBox)

   End Interface

End Namespace
