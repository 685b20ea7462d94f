' A CSV table bound to a File, with name, columns, rows chosen by a selector, encoding, delimiter,
' a header-row flag and a Save returning success.
Imports cc.NorlaRix.Data

Namespace NorlaRix.Files.Csv

   Public Interface ITable
      Property Name() As String
      ReadOnly Property Columns() As IColumns
      ReadOnly Property Rows(ByVal Selector As ISelector) As IRows
      ReadOnly Property File() As File
      Function Save() As Boolean
      Property Encoding() As System.Text.Encoding
      Property Delimiter() As String
      Property HasHeaderRow() As Boolean
   End Interface

End Namespace
