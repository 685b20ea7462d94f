' Sort directions; Empty is 0 and therefore the default value.
Namespace NorlaRix.DB

   Public Enum SortDirections
      Empty
      Ascending
      Descending
   End Enum

End Namespace
