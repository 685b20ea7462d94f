' Lists the currencies the code can name, one enum member each.
Namespace Country
#Region "Enums"

   Public Enum Currency
      Euro
      Lire
      DM
      ÖS
      UDS
   End Enum

#End Region
End Namespace
