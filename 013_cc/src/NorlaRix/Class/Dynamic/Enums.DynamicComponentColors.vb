' Three component colors; Blue is 0 and so the default.
Namespace NorlaRix.Class.Dynamic

   Public Enum DynamicComponentColors
      Blue
      Yellow
      Green
   End Enum

End Namespace
