' A fixed-size column of a Random table: name, text, size, read-only start position, format flag,
' description, an optional assigner, and conversion to and from XML and a DataBox.
Namespace NorlaRix.Files.Random

   Public Interface IColumn
      Property Name() As String
      Property Text() As String
      Property Size() As Integer
      ReadOnly Property StartPosition() As Integer
      Property FormatFlag() As String
      Property Description() As String
      ReadOnly Property Columns() As IColumns
      ReadOnly Property HasAssigner() As Boolean
      Property Assigner() As IFieldAssigner(Of String, Object)

      Function ToXml() As String
      Sub FromXml(XmlString As String)

      Function ToBox() As Data.DataBox
      Sub FromBox(Box As Data.DataBox)
   End Interface

End Namespace
