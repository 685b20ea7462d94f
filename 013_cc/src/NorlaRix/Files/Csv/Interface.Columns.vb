' Dictionary of CSV columns by string key that can create a new column and knows its table.
Imports System.Collections
Imports System.Collections.Generic

Namespace NorlaRix.Files.Csv

   Public Interface IColumns
      Inherits IDictionary(Of String, IColumn)

      Function NewCol(Name As String) As IColumn

      ReadOnly Property Table() As ITable

   End Interface

End Namespace
