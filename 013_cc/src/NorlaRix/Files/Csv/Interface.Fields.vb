' Dictionary of a row's fields by string key, linked back to that row.
Imports System.Collections
Imports System.Collections.Generic

Namespace NorlaRix.Files.Csv

   Public Interface IFields
      Inherits IDictionary(Of String, IField)

      ReadOnly Property Row() As IRow
   End Interface

End Namespace
