Imports System.Globalization
Namespace NorlaRix.Time
''' <summary>
''' A Monday-to-Sunday week. Week 1 is the first week with four days in the year
''' (Dates.FirstFourDayWeekMonday).
''' </summary>
<Serializable()>
Public Class Week
    Public YearNum As Integer
    Private mYear As TimeYear
    Private mWeek As Integer

    Sub New()
    End Sub

    ''' <summary>
    ''' Early January days that belong to the last week of the year before take that year.
    ''' </summary>
    Sub New(Date1 As Date)
        YearNum = Date1.Year
        mWeek = [Of](Date1)
        If mWeek > 50 And Date1.Month = 1 Then YearNum -= 1
    End Sub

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
            Return mWeek
        End Get
        Set(value As Integer)
            If value > 53 Or value < 1 Then Throw New Exception("Value is out of range: (" + value.ToString + ") 1..53")
            mWeek = value
        End Set
    End Property

    ReadOnly Property FirstDate As Date
        Get
            Return Dates.FirstFourDayWeekMonday(YearNum).AddDays((mWeek - 1) * 7)
        End Get
    End Property

    ReadOnly Property LastDate As Date
        Get
            Return FirstDate.AddDays(6)
        End Get
    End Property

    ''' <summary>
    ''' The week number of the date, 1..53; days at the end of December keep counting in their year.
    ''' </summary>
    Shared Function [Of](Date1 As Date) As Integer
        Return CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(Date1, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
    End Function

    Private mDays As Days
    ReadOnly Property Days As Days
        Get
            If mDays Is Nothing Then mDays = New Days
            mDays.From(FirstDate, LastDate)
            Return mDays
        End Get
    End Property

End Class
End Namespace
