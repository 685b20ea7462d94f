Imports System.Globalization
Namespace NorlaRix.Time
<Serializable()>
Public Class Month
    Public YearNum As Integer
    Private mYear As TimeYear
    Private mMonth As Integer

    Sub New()
    End Sub

    Sub New(Date1 As Date)
        YearNum = Date1.Year
        mMonth = Date1.Month
    End Sub

    ''' <summary>
    ''' The getter hands out one cached TimeYear and overwrites its Value from YearNum on every
    ''' read, as for Semester.
    ''' </summary>
    Property Year As TimeYear
        Get
            If mYear Is Nothing Then mYear = New TimeYear
            mYear.Value = YearNum
            Return mYear
        End Get
        Set(value As TimeYear)
            YearNum = value.Value
            mYear = value
        End Set
    End Property

    Property Value As Integer
        Get
            Return mMonth
        End Get
        Set(value As Integer)
            If value > 12 Or value < 1 Then Throw New Exception("Value is out of range: (" + value.ToString + ") 1..12")
            mMonth = value
        End Set
    End Property

    ReadOnly Property FirstDate As Date
        Get
            Return New Date(YearNum, mMonth, 1)
        End Get
    End Property

    ReadOnly Property LastDate As Date
        Get
            Return New Date(YearNum, mMonth, Date.DaysInMonth(YearNum, mMonth))
        End Get
    End Property

    Shared Function LastDateOf(Date1 As Date) As Date
        Return (New Month(Date1)).LastDate
    End Function

    ''' <summary>
    ''' The month's name (1..12) in the given language; any language not listed uses German names,
    ''' as Day.DayName does.
    ''' </summary>
    Shared Function MonthName(MonthValue As Integer, Language As World.LanguageIds) As String
        Select Case Language
            Case World.LanguageIds.Italian
                Return CultureInfo.GetCultureInfo("it-IT").DateTimeFormat.GetMonthName(MonthValue)
            Case World.LanguageIds.English
                Return CultureInfo.GetCultureInfo("en-US").DateTimeFormat.GetMonthName(MonthValue)
            Case Else
                Return CultureInfo.GetCultureInfo("de-DE").DateTimeFormat.GetMonthName(MonthValue)
        End Select
    End Function

End Class
End Namespace
