' List of CSV rows that knows the table it belongs to.
Imports System.Collections
Imports System.Collections.Generic

Namespace NorlaRix.Files.Csv

   Public Interface IRows
      Inherits IList(Of IRow)

      ReadOnly Property Table() As ITable

   End Interface

End Namespace
