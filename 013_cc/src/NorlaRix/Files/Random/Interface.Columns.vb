' Dictionary of fixed-size columns by string key. New columns are created with a size and
' optionally a format flag and description. The collection reports the record length, each
' column's start position by name, and its table.
Imports System.Collections
Imports System.Collections.Generic

Namespace NorlaRix.Files.Random

   Public Interface IColumns
      Inherits IDictionary(Of String, IColumn)

      Function NewCol(Name As String, Size As Long) As IColumn
      Function NewCol(Name As String, Size As Long, FormatFlag As String, Description As String) As IColumn

      ReadOnly Property Table() As ITable
      ReadOnly Property RecordLen() As Integer
      ReadOnly Property StartPositionOf(Name As String) As Integer
   End Interface

End Namespace
