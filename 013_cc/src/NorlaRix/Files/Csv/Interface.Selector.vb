' Decides for a single row whether it is selected, as ITable.Rows takes it.
Namespace NorlaRix.Files.Csv

   Public Interface ISelector
      Function IsSelected(Row As IRow) As Boolean
   End Interface

End Namespace
