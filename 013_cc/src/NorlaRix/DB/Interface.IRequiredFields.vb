' Returns the RequiredDbFields for the given year.
Namespace NorlaRix.DB

   Public Interface IRequiredFields
      Function GetRequiredDbFields(Year As Integer) As RequiredDbFields
   End Interface

End Namespace
