' File kinds offered as file filters; AllFiles is 0 and so the default.
Namespace NorlaRix.Data
   Public Enum FileFilterItemTypes
      AllFiles
      Text
      Pdf
      Csv
      Xml
      Office
      ExcelAll
      Excel
      Excel2010
      Excel97
      Excel97_2010
      Word
      PowerPoint
      Images
   End Enum
End Namespace
