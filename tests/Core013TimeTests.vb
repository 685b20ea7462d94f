Imports cc.NorlaRix.Time

''' <summary>013: dates and periods.</summary>
Public Class Core013TimeTests

    Shared ReadOnly D As New Date(2024, 8, 14)

    <Fact>
    Sub PeriodsOfADate()
        Dim Day As New Day(D)
        Assert.Equal(2024, Day.Year.Value)
        Assert.Equal((New Date(2024, 7, 1), New Date(2024, 12, 31)), (Day.Semester.FirstDate, Day.Semester.LastDate))
        Assert.Equal((New Date(2024, 7, 1), New Date(2024, 9, 30)), (Day.Quarter.FirstDate, Day.Quarter.LastDate))
        Assert.Equal((New Date(2024, 7, 1), New Date(2024, 8, 31)), (Day.Bimester.FirstDate, Day.Bimester.LastDate))
        Assert.Equal((New Date(2024, 8, 1), New Date(2024, 8, 31)), (Day.Month.FirstDate, Day.Month.LastDate))
        Assert.Equal(33, Day.Week.Value)
        Assert.Equal((New Date(2024, 8, 12), New Date(2024, 8, 18)), (Day.Week.FirstDate, Day.Week.LastDate))
        Assert.Equal((New Date(2024, 1, 1), New Date(2024, 12, 31)), (Day.Year.FirstDate, Day.Year.LastDate))
        Assert.Equal((2, 3, 4), (Semester.Of(D), Quarter.Of(D), Bimester.Of(D)))
        Assert.Equal(New Date(2024, 2, 29), Month.LastDateOf(New Date(2024, 2, 3)))
        Assert.Equal("agosto", Month.MonthName(8, cc.World.LanguageIds.Italian))
        Assert.Equal("August", Month.MonthName(8, cc.World.LanguageIds.English))
    End Sub

    <Fact>
    Sub WeeksAtTheTurnOfTheYear()
        Dim W As New Week(New Date(2021, 1, 2))
        Assert.Equal(53, W.Value)
        Assert.Equal(2020, W.YearNum)
        Assert.Equal(New Date(2020, 12, 28), W.FirstDate)
        Dim Last As New Week(New Date(2024, 12, 31))
        Assert.Equal((2024, 53), (Last.YearNum, Last.Value))
        Assert.Equal(New Date(2024, 12, 30), Last.FirstDate)
        Assert.Equal((53, 52), (New TimeYear(2020).LastWeek.Value, New TimeYear(2021).LastWeek.Value))
        Assert.Equal(7, W.Days.Count)
    End Sub

    <Fact>
    Sub DaysStepAndCompare()
        Dim Day As New Day(New Date(2024, 2, 28))
        Assert.Equal(New Date(2024, 3, 1), (Day + 2).Value)
        Assert.True(Day < Day + 1)
        Assert.True(New Day(New Date(2024, 2, 28)) = Day)
        Assert.Equal("20240228", Day.ToYYYYMMDD(Day.Value))
        Assert.Equal(New Date(2024, 2, 28), Day.FromYYYYMMDD("20240228"))
        Dim Back As New Day
        Back.FromOAField(Day.ToOAField)
        Assert.True(Back = Day)
    End Sub

    <Fact>
    Sub DateSpanCountsBetweenTwoDates()
        Dim S As New DateSpan(New Date(2023, 11, 15), New Date(2024, 3, 10))
        Assert.Equal(116, S.Days)
        Assert.Equal(117, S.Dates.Count)
        Assert.Equal({2023, 2024}, S.Years)
        Assert.Equal(5, S.Months.Length)
        Assert.Equal({4, 1}, S.Quarters.Select(Function(q) q.Value))
        Assert.Equal(2, S.Semesters.Length)
        Assert.Equal(46, S.Weeks.First.Value)
        Assert.Contains(S.Weeks, Function(w) w.Value = 10 AndAlso w.YearNum = 2024)
        Assert.True(S.Contains(New Date(2024, 1, 1)))
        Assert.False(S.Contains(New Date(2024, 3, 11)))
        Assert.True(S.Contains(New Month(New Date(2024, 2, 1))))
        Assert.False(S.Contains(New Quarter(New Date(2024, 1, 1))))
        Assert.Equal(2, New DateSpan(New Date(2024, 3, 1), New Date(2024, 3, 3)).Days)
        Assert.True(New DateSpan(New Date(2024, 3, 1), New Date(2024, 3, 3)) = New DateSpan(New Date(2024, 3, 1), New Date(2024, 3, 3)))
        S.FirstYear = 2022
        S.LastYear = 2025
        Assert.Equal((New Date(2022, 1, 1), New Date(2025, 12, 31)), (S.FirstDate, S.LastDate))
        ' Dates given latest first still close the span.
        Dim Given As New DateSpan
        Given.SetDate(New Date(2024, 3, 10))
        Given.SetDate(New Date(2024, 3, 5))
        Assert.Equal((New Date(2024, 3, 5), New Date(2024, 3, 10)), (Given.FirstDate, Given.LastDate))
        ' A year set on a year span follows its later changes.
        Dim Years As New YearSpan(2019, 2021)
        Years.FirstYear = 2018
        Years.FirstTimeYear.Value = 2020
        Assert.False(Years.Contains(New Date(2019, 6, 1)))
    End Sub

    <Fact>
    Sub ABoundedDayTakesATimeOfItsLastDay()
        Dim Last As New Day(New Date(2024, 3, 1), Date.MinValue, New Date(2024, 3, 1))
        Last.Value = New Date(2024, 3, 1, 15, 30, 0)
        Assert.Equal(New Date(2024, 3, 1), Last.Value.Date)
    End Sub
End Class
