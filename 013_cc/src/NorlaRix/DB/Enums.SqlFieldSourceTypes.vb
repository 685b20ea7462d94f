' Kinds of SQL field source; Empty is 0 and so the default.
Namespace NorlaRix.DB

   Public Enum SqlFieldSourceTypes
      Empty
      DbField
      ValueField
      Comparer
   End Enum

End Namespace
