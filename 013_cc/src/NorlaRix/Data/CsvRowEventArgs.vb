' Event data for row creation: CsvRowEventArgs carries a file and a row, and CsvRowBeforeEventArgs
' lets a handler cancel creation or supply a replacement row.
Namespace NorlaRix.Data

Public Class CsvRowEventArgs : Inherits EventArgs

  ' ----------------------------------------------------------------------------------------------
  ' Constructor: 
  Public ReadOnly CsvFile As CsvFile
  Public ReadOnly CsvRow As CsvRow
  Sub New(CsvFile As CsvFile, CsvRow As CsvRow)
    Me.CsvFile = CsvFile
    Me.CsvRow = CsvRow
  End Sub

End Class

Public Class CsvRowBeforeEventArgs : Inherits CsvRowEventArgs

  ' ----------------------------------------------------------------------------------------------
  ' The action can be canceled and the row can be replaced. 
  Public CsvRow As CsvRow
  ''' <summary>
  ''' The CsvRow field above shadows the read-only base field, which this constructor leaves
  ''' Nothing. NewRow reads the shadowing field, so handlers must set it through this type.
  ''' </summary>
  Public Cancel As Boolean

  ' ----------------------------------------------------------------------------------------------
  ' Constructor: 
  Sub New(CsvFile As CsvFile)
    MyBase.New(CsvFile, Nothing)
  End Sub

End Class
End Namespace
