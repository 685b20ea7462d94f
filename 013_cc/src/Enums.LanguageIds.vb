' Names the three languages texts are kept in; German is 0, the default.
Partial Public Class World

   Public Enum LanguageIds
      German
      Italian
      English
   End Enum

End Class
