' Plain list of CsvFile objects with nothing beyond List(Of CsvFile).
Namespace NorlaRix.Data

Public Class CsvFiles : Inherits List(Of CsvFile)

  ' ----------------------------------------------------------------------------------------------
  ' Constructor: 
  Sub New()
    MyBase.new()
  End Sub

End Class
End Namespace
