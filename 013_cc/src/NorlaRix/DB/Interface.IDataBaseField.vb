' Exposes a read-only database field name, FieldName.
Namespace NorlaRix.DB
   Public Interface IDataBaseField
      ReadOnly Property FieldName As String
   End Interface
End Namespace
