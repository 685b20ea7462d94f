' Image size steps named x16 to x256; x16 is 0, the default.
Namespace NorlaRix.Build

   Public Enum ImageSizes
      x16
      x24
      x32
      x48
      x64
      x128
      x256
   End Enum

End Namespace
