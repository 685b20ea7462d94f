' Declares a time unit that reports its kind and offers Incr with or without an integer argument.
' TimeUnits lists granularities from Year down to Minute, plus DateSpan and Time.
Option Explicit On
Option Strict On

Imports System.ComponentModel

Namespace NorlaRix.Time

    Public Interface ITimeUnit
        ReadOnly Property UnitType() As TimeUnits
        Function Incr() As Integer
        Function Incr(ByVal Value As Integer) As Integer
    End Interface

    Public Enum TimeUnits
        Year
        Semester
        Quarter
        Bimester
        Month
        Week
        DateSpan
        Day
        Hour
        Minute
        Time
    End Enum
End Namespace
