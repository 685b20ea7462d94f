' Exposes a read-only value field name, ValueFieldName.
Namespace NorlaRix.DB

   Public Interface IValueFieldsField
      ReadOnly Property ValueFieldName() As String
   End Interface

End Namespace
