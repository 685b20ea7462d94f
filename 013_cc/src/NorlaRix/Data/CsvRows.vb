' List of CsvRow objects that CsvFile fills, caches and saves in list order.
Namespace NorlaRix.Data

Public Class CsvRows : Inherits List(Of CsvRow)

  ' ----------------------------------------------------------------------------------------------
  ' Constructor: 
  Sub New()
    MyBase.new()
  End Sub

End Class
End Namespace
