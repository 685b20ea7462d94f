' Defines the document formats and content source kinds the loader distinguishes; both start with
' Empty as zero.
Imports System.Drawing.Printing

Namespace Text
Public Enum WordDataFormats
    Empty
    Word = 1024
    Word97 = 64
    Rtf = 8
    Pdf = 512
    PdfA = 2048
    Html = 4
    Txt = 16
    TxtAnsi = 1
End Enum

Friend Enum WordDataContentTypes
    Empty
    [String]
    Stream
    File
End Enum

End Namespace
