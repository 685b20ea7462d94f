' Comparison operators for SQL filters, from equality and ranges to text matching, value sets,
' selections and text expressions; IncludeAll is 0, the default.
Namespace NorlaRix.DB

   Public Enum SqlCompareOperators
      IncludeAll
      Equal
      NotEqual
      Higher
      HigherEqual
      Lower
      LowerEqual
      IsEmpty
      IsNotEmpty
      Between
      NotBetween
      IsAnyOf
      IsNoneOf
      StartsWith
      Contains
      NotContains
      EndsWith
      [True]
      [False]
      InSelection
      NotInSelection
      TextExpression
   End Enum

End Namespace
