' Exposes a read-only column name, DtColumnName.
Namespace NorlaRix.DB
   Public Interface IDtColumnField
      ReadOnly Property DtColumnName As String
   End Interface
End Namespace
