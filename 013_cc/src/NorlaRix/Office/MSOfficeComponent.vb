' Enumerates Office applications; MSAccess is first, so it is the zero default.
Option Explicit On
Option Strict On

Namespace NorlaRix.Office
    Public Enum MSOfficeComponent
        MSAccess
        MSExcel
        MSOutlook
        MSPowerPoint
        MSWord
    End Enum
End Namespace
