' Holds a date range whose ends treat Date.MinValue as unset, a year-based range built on it, the
' TimeYear unit, and the event-argument classes. DateSpan stores two dates. Its Contains overloads
' treat an unset end as open on that side, and its list properties step from FirstDate towards
' LastDate to build months, bimesters, quarters, semesters, weeks and single dates. YearSpan holds
' two TimeYear objects that point back to it through BoundSpan. When one of these changes its
' Value, DoYearChange copies the year boundaries into the base dates, unless ValidateSpan is set,
' in which case the new year is first checked against the span. Several properties cache one
' object and refresh it on every read, so a result kept from an earlier read changes with the next
' read.
Namespace NorlaRix.Time
    ''' <summary>
    ''' A range between FirstDate and LastDate, where Date.MinValue on either end means that end is
    ''' unset. It is serializable apart from the shared display text.
    ''' </summary>
    <Serializable()>
    Public Class DateSpan
        Implements ITimeUnit
        'Diese Klasse enthält einen Zeitraum.

        <NonSerialized()> Public Shared DefaultText As String = [To].Language("Datum von..bis", "Data da..a", "Date from..to")

        ''' <summary>
        ''' Leaves both ends at Date.MinValue, so IsEmpty is True and every Contains overload
        ''' returns True.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal FirstDate As Date, ByVal LastDate As Date)
            Me.FirstDate = FirstDate
            Me.LastDate = LastDate
        End Sub
        Public Sub New(ByVal FirstDay As Day, ByVal LastDay As Day)
            FirstDate = FirstDay.Value
            LastDate = LastDay.Value
        End Sub
        ''' <summary>
        ''' Covers whole calendar years. For example, 2020 and 2021 give 1 Jan 2020..31 Dec 2021,
        ''' both at midnight.
        ''' </summary>
        Public Sub New(ByVal FirstYear As Integer, ByVal LastYear As Integer)
            FirstDate = New Date(FirstYear, 1, 1)
            LastDate = New Date(LastYear, 12, 31)
        End Sub

        ''' <summary>
        ''' Built from the cached FirstDay, so it follows the current FirstDate.
        ''' </summary>
        Public ReadOnly Property FirstTimeYear() As TimeYear
            Get
                Return FirstDay.Year
            End Get
        End Property
        Public ReadOnly Property LastTimeYear() As TimeYear
            Get
                Return LastDay.Year
            End Get
        End Property

        ''' <summary>
        ''' The getter returns 0 when FirstDate is unset, because the function result is never
        ''' assigned. The setter moves FirstDate to 1 Jan of the given year through FirstDay, and
        ''' the TimeYear setter throws on a negative year.
        ''' </summary>
        Public Property FirstYear() As Integer
            Get
                If Not FirstDate.Equals(Date.MinValue) Then
                    Return FirstDate.Year
                End If
            End Get
            Set(ByVal Value As Integer)
                FirstDay = New TimeYear(Value).FirstDay
            End Set
        End Property
        Public Property LastYear() As Integer
            Get
                If Not LastDate.Equals(Date.MinValue) Then
                    Return LastDate.Year
                End If
            End Get
            Set(ByVal Value As Integer)
                LastDay = New TimeYear(Value).LastDay
            End Set
        End Property

        ''' <summary>
        ''' Only narrows the range and never widens it. For 1 Jan 2020..31 Dec 2025, SetLimits(2021,
        ''' 2023) gives 1 Jan 2021..31 Dec 2023. An unset FirstDate is below every limit, so it
        ''' takes the limit. An unset LastDate is never greater than the limit, so it stays open.
        ''' </summary>
        Public Sub SetLimits(ByVal FirstDate As Date, ByVal LastDate As Date)
            If Me.FirstDate < FirstDate Then
                Me.FirstDate = FirstDate
            End If
            If Me.LastDate > LastDate Then
                Me.LastDate = LastDate
            End If
        End Sub
        Public Sub SetLimits(ByVal FirstYear As Integer, ByVal LastYear As Integer)
            SetLimits(New Date(FirstYear, 1, 1), New Date(LastYear, 12, 31))
        End Sub

        ''' <summary>
        ''' True only when both ends are unset. Otherwise the getter falls through and returns the
        ''' Boolean default, False.
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                If FirstDate.Equals(Date.MinValue) Then
                    If LastDate.Equals(Date.MinValue) Then
                        Return True
                    End If
                End If
            End Get
        End Property

        ''' <summary>
        ''' Each Contains overload leaves the function result at False when the lower test fails. An
        ''' unset end passes its own test, so an open end accepts anything on that side. Both ends
        ''' are inclusive.
        ''' </summary>
        Public Function Contains(ByVal [Date] As Date) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse [Date] >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse [Date] <= LastDate Then
                Return True
            End If
        End Function
        ''' <summary>
        ''' The whole year must lie inside the range. For 1 Jul 2020..31 Dec 2022, a value of 2020
        ''' fails because 1 Jan 2020 is before 1 Jul 2020, while 2021 passes.
        ''' </summary>
        Public Function Contains(ByVal YearValue As Integer) As Boolean
            Dim Year = New TimeYear(YearValue)
            If FirstDate.Equals(Date.MinValue) OrElse Year.FirstDate >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Year.LastDate <= LastDate Then
                Return True
            End If
        End Function
        Public Function Contains(ByVal Year As TimeYear) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Year.FirstDate >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Year.LastDate <= LastDate Then
                Return True
            End If
        End Function
        Public Function Contains(ByVal Semester As Semester) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Semester.FirstDate >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Semester.LastDate <= LastDate Then
                Return True
            End If
        End Function
        Public Function Contains(ByVal Quarter As Quarter) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Quarter.FirstDate >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Quarter.LastDate <= LastDate Then
                Return True
            End If
        End Function
        Public Function Contains(ByVal Bimester As Bimester) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Bimester.FirstDate >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Bimester.LastDate <= LastDate Then
                Return True
            End If
        End Function
        Public Function Contains(ByVal Month As Month) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Month.FirstDate >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Month.LastDate <= LastDate Then
                Return True
            End If
        End Function
        Public Function Contains(ByVal Week As Week) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Week.FirstDate >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Week.LastDate <= LastDate Then
                Return True
            End If
        End Function
        ''' <summary>
        ''' Compares Day objects with FirstDay and LastDay instead of the raw dates, so it depends
        ''' on the comparison operators of Day.
        ''' </summary>
        Public Function Contains(ByVal Day As Day) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Day >= FirstDay Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Day <= LastDay Then
                Return True
            End If
        End Function
        ''' <summary>
        ''' Compares exact points in time. A LastDate without a time part is midnight, so 10:00 on
        ''' the last day is after LastDate and returns False.
        ''' </summary>
        Public Function Contains(ByVal Hour As Hour) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Hour.Time >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Hour.Time <= LastDate Then
                Return True
            End If
        End Function
        Public Function Contains(ByVal Minute As Minute) As Boolean
            If FirstDate.Equals(Date.MinValue) OrElse Minute.Time >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Minute.Time <= LastDate Then
                Return True
            End If
        End Function
        ''' <summary>
        ''' A point in time; there is no Time class, which would hide the namespace Time.
        ''' </summary>
        Public Function Contains(ByVal Time As Date?) As Boolean
            ' Time must hold a value, because reading Value of an empty nullable throws
            ' InvalidOperationException.
            If FirstDate.Equals(Date.MinValue) OrElse Time.Value >= FirstDate Then
            Else
                Exit Function
            End If
            If LastDate.Equals(Date.MinValue) OrElse Time.Value <= LastDate Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' Date.MinValue and OADate 0 (midnight 30 Dec 1899) are ignored as unset. The first
        ''' accepted value sets only FirstDate, and later values extend whichever end they fall
        ''' outside. For example, 5 Mar then 10 Mar, or 10 Mar then 5 Mar, gives 5 Mar..10 Mar;
        ''' 7 Mar afterwards changes nothing.
        ''' </summary>
        Public Sub SetDate(ByVal Value As Date)
            ' A value whose ToOADate is 0 is dropped just like Date.MinValue, so it can never
            ' become an end.
            If Value.Equals(Date.MinValue) OrElse Value.ToOADate = 0 Then Exit Sub
            If FirstDate.Ticks = 0 OrElse Value < FirstDate Then
                ' Ticks = 0 is the same test as comparing with Date.MinValue. When an earlier
                ' value arrives while LastDate is still unset, the old FirstDate moves to LastDate
                ' before FirstDate is overwritten.
                If LastDate.Ticks = 0 Then LastDate = FirstDate
                FirstDate = Value
            ElseIf Value > LastDate Then
                LastDate = Value
            End If
        End Sub

        Public ReadOnly Property TimeYears() As TimeYear()
            Get
                ' With an unset end, the result is a single element taken from that end's Day
                ' instead of a range of years.
                If FirstDate.Equals(Date.MinValue) Then
                    Return {FirstDay.Year}
                End If
                If LastDate.Equals(Date.MinValue) Then
                    Return {LastDay.Year}
                End If

                Dim Cnt As Integer
                ' The array size is LastYear - FirstYear + 1. For example, 2020..2022 gives three
                ' TimeYear objects for 2020, 2021 and 2022.
                Dim Years(LastYear - FirstYear) As TimeYear
                For I = FirstYear To LastYear
                    Years(Cnt) = New TimeYear(I)
                    Cnt += 1
                Next
                TimeYears = Years
            End Get
        End Property
        Private mYearSpan As YearSpan
        ''' <summary>
        ''' Returns the same YearSpan instance on every read, with its years reset from this range.
        ''' A reference kept by a caller therefore changes on the next read.
        ''' </summary>
        Public ReadOnly Property YearSpan() As YearSpan
            Get
                If mYearSpan Is Nothing Then
                    mYearSpan = New YearSpan(FirstYear, LastYear)
                Else
                    mYearSpan.FirstYear = FirstYear
                    mYearSpan.LastYear = LastYear
                End If
                YearSpan = mYearSpan
            End Get
        End Property
        Private mYears As List(Of Integer)
        ''' <summary>
        ''' The same list is cleared and refilled on every read, so a list kept from an earlier read
        ''' is overwritten. With an unset end it holds one year, taken from that end's Day.
        ''' </summary>
        Public ReadOnly Property Years() As List(Of Integer)
            Get
                If mYears Is Nothing Then
                    mYears = New List(Of Integer)
                Else
                    mYears.Clear()
                End If

                If FirstDate.Equals(Date.MinValue) Then
                    mYears.Add(FirstDay.Year.Value)
                ElseIf LastDate.Equals(Date.MinValue) Then
                    mYears.Add(LastDay.Year.Value)
                Else
                    For I = FirstYear To LastYear
                        mYears.Add(I)
                    Next
                End If

                Years = mYears
            End Get
        End Property
        ''' <summary>
        ''' Steps one calendar month at a time from FirstDate until it passes the end date from
        ''' Month.LastDateOf, adding one Month per step. AddMonths clamps the day, so 31 Jan goes to
        ''' 29 Feb 2024 and then 29 Mar, and each step still lands in the next month.
        ''' </summary>
        Public ReadOnly Property Months() As Month()
            Get
                Months = New Month() {}
                Dim Cnt As Integer = 0
                Dim Date1 As Date = FirstDay.Value
                Dim Date2 As Date = Month.LastDateOf(LastDate)

                Do Until Date1 > Date2
                    ' The array grows by one element per step, copying the existing elements each
                    ' time.
                    ReDim Preserve Months(Cnt)
                    ' With parentheses the name would call the property again, not index its result.
                    Months.SetValue(New Month(Date1), Cnt)

                    Date1 = Date1.AddMonths(1)
                    Cnt += 1
                Loop
            End Get
        End Property
        ''' <summary>
        ''' Same stepping as Months, but two months per step from FirstDate, with the end from
        ''' Bimester.LastDateOf.
        ''' </summary>
        Public ReadOnly Property Bimesters() As Bimester()
            Get
                Bimesters = New Bimester() {}
                Dim Cnt As Integer = 0
                Dim Date1 As Date = FirstDate
                Dim Date2 As Date = Bimester.LastDateOf(LastDate)

                Do Until Date1 > Date2
                    ReDim Preserve Bimesters(Cnt)
                    Bimesters.SetValue(New Bimester(Date1), Cnt)

                    Date1 = Date1.AddMonths(2)
                    Cnt += 1
                Loop
            End Get
        End Property
        ''' <summary>
        ''' Same stepping as Months, but three months per step, with the end from
        ''' Quarter.LastDateOf.
        ''' </summary>
        Public ReadOnly Property Quarters() As Quarter()
            Get
                Quarters = New Quarter() {}
                Dim Cnt As Integer = 0
                Dim Date1 As Date = FirstDate
                Dim Date2 As Date = Quarter.LastDateOf(LastDate)

                Do Until Date1 > Date2
                    ReDim Preserve Quarters(Cnt)
                    Quarters.SetValue(New Quarter(Date1), Cnt)

                    Date1 = Date1.AddMonths(3)
                    Cnt += 1
                Loop
            End Get
        End Property
        ''' <summary>
        ''' Same stepping as Months, but six months per step, with the end from Semester.LastDateOf.
        ''' </summary>
        Public ReadOnly Property Semesters() As Semester()
            Get
                Semesters = New Semester() {}
                Dim Cnt As Integer = 0
                Dim Date1 As Date = FirstDate
                Dim Date2 As Date = Semester.LastDateOf(LastDate)

                Do Until Date1 > Date2
                    ReDim Preserve Semesters(Cnt)
                    Semesters.SetValue(New Semester(Date1), Cnt)

                    Date1 = Date1.AddMonths(6)
                    Cnt += 1
                Loop
            End Get
        End Property

        Public ReadOnly Property Weeks() As Weeks
            Get
                Weeks = New Weeks

                Dim Date1 As Date = FirstDate
                ' Extending the end by six days lets the 7-day steps reach into the week around
                ' LastDate. For 1 Mar..10 Mar, Date1 takes 1, 8 and 15 Mar (15 ≤ 16), and the loop
                ' stops at 22 Mar, so three Week objects are added.
                Dim Date2 As Date = LastDate.AddDays(6)

                Do Until Date1 > Date2
                    Weeks.Add(New Week(Date1))
                    Date1 = Date1.AddDays(7)
                Loop
            End Get
        End Property
        Public ReadOnly Property Dates() As Dates
            Get
                Dates = New Dates
                Dim Cnt As Integer = 0
                ' The integer OADate values are used only as a loop counter. Each day is FirstDate
                ' plus Cnt days, both ends included. For example, 1 Mar..3 Mar adds 1, 2 and 3
                ' Mar.
                For I As Integer = CInt(FirstDate.Date.ToOADate) To CInt(LastDate.Date.ToOADate)
                    Dates.Add(FirstDate.AddDays(Cnt))
                    Cnt += 1
                Next
            End Get
        End Property

        Public ReadOnly Property Days() As Integer
            Get
                ' The days from FirstDate to LastDate: 1 Mar..3 Mar gives 2.
                Days = 1
                For Y = FirstDate.Year To LastDate.Year
                    If Date.IsLeapYear(Y) Then
                        Days += 366
                    Else
                        Days += 365
                    End If
                Next
                Days -= (FirstDate.DayOfYear + 1)
                If Date.IsLeapYear(LastDate.Year) Then
                    Days -= (366 - LastDate.DayOfYear)
                Else
                    Days -= (365 - LastDate.DayOfYear)
                End If
            End Get
        End Property

        Public ReadOnly Property HasFirstDate() As Boolean
            Get
                Return Not FirstDate.Equals(Date.MinValue)
            End Get
        End Property
        Public ReadOnly Property HasLastDate() As Boolean
            Get
                Return Not LastDate.Equals(Date.MinValue)
            End Get
        End Property

        ''' <summary>
        ''' Date.MinValue marks the end as unset. Every member of DateSpan tests for that value
        ''' instead of a separate flag.
        ''' </summary>
        Private mFirstDate As Date = Date.MinValue
        Public Property FirstDate() As Date
            Get
                Return mFirstDate
            End Get
            Set(ByVal Value As Date)
                mFirstDate = Value
            End Set
        End Property
        Private mLastDate As Date = Date.MinValue
        Public Property LastDate() As Date
            Get
                Return mLastDate
            End Get
            Set(ByVal Value As Date)
                mLastDate = Value
            End Set
        End Property

        Private mFirstDay As Day
        ''' <summary>
        ''' The getter reuses one Day object and resets it to FirstDate, so a kept reference follows
        ''' later changes. The setter writes the backing date field directly and ignores the cached
        ''' Day.
        ''' </summary>
        Public Property FirstDay() As Day
            Get
                If mFirstDay Is Nothing Then
                    mFirstDay = New Day(FirstDate)
                Else
                    mFirstDay.Value = FirstDate
                End If
                FirstDay = mFirstDay
            End Get
            Set(ByVal Value As Day)
                mFirstDate = Value.Value
            End Set
        End Property
        Private mLastDay As Day
        ''' <summary>
        ''' Same caching as FirstDay, but for LastDate. The setter writes the backing date field
        ''' directly.
        ''' </summary>
        Public Property LastDay() As Day
            Get
                If mLastDay Is Nothing Then
                    mLastDay = New Day(LastDate)
                Else
                    mLastDay.Value = LastDate
                End If
                LastDay = mLastDay
            End Get
            Set(ByVal Value As Day)
                mLastDate = Value.Value
            End Set
        End Property

        ''' <summary>
        ''' A new, independent DateSpan with the same two dates. Cached Day, YearSpan and list
        ''' objects are not carried over.
        ''' </summary>
        Public Overloads Function Clone() As DateSpan
            Clone = New DateSpan
            Clone.FirstDate = FirstDate
            Clone.LastDate = LastDate
        End Function
        ''' <summary>
        ''' An unset end shows as "..". Set ends use the short date format of the current culture.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Not FirstDate.Equals(Date.MinValue) Then
                ToString = FirstDate.ToShortDateString
            Else
                ToString = ".."
            End If
            ToString &= " - "
            If Not LastDate.Equals(Date.MinValue) Then
                ToString &= LastDate.ToShortDateString
            Else
                ToString &= ".."
            End If
        End Function

        Public ReadOnly Property DateSpan() As DateSpan
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Moves LastDate one day forward through the overload below. FirstDate is never touched.
        ''' </summary>
        Public Function Incr() As Integer Implements ITimeUnit.Incr
            Incr(1)
        End Function
        ''' <summary>
        ''' Shifts only LastDate by Value days, which may be negative, and returns its OADate
        ''' rounded to an Integer by CInt.
        ''' </summary>
        Public Function Incr(ByVal Value As Integer) As Integer Implements ITimeUnit.Incr
            LastDate = LastDate.AddDays(Value)
            Return CInt(LastDate.ToOADate)
        End Function

        Public ReadOnly Property Text() As String
            Get
                Return ToString()
            End Get
        End Property
        Public ReadOnly Property UnitType() As TimeUnits Implements ITimeUnit.UnitType
            Get
                Return TimeUnits.DateSpan
            End Get
        End Property

        ''' <summary>
        ''' Maps LastDate to and from its whole OADate number. For example, 1 Jan 1900 is OADate 2.
        ''' </summary>
        Public Property Value() As Integer
            Get
                Return CInt(LastDate.ToOADate)
            End Get
            Set(ByVal Value As Integer)
                LastDate = Date.FromOADate(Value)
            End Set
        End Property
        ''' <summary>
        ''' Only FirstDate's year is read or replaced, keeping its month and day. Setting a non-leap
        ''' year while FirstDate is 29 Feb throws from the Date constructor.
        ''' </summary>
        Public Property Year() As TimeYear
            Get
                Return New TimeYear(FirstDate.Year)
            End Get
            Set(ByVal Value As TimeYear)
                FirstDate = New Date(Value.Value, FirstDate.Month, FirstDate.Day)
            End Set
        End Property

        ''' <summary>
        ''' Two Nothing values are equal, and one Nothing value never is. Otherwise both dates must
        ''' compare equal, and if they differ the operator returns the Boolean default, False.
        ''' </summary>
        Public Shared Operator =(ByVal DateSpan1 As DateSpan, ByVal DateSpan2 As DateSpan) As Boolean
            If DateSpan1 Is Nothing AndAlso DateSpan2 Is Nothing Then _
                Return True
            If DateSpan1 Is Nothing OrElse DateSpan2 Is Nothing Then _
                Return False
            If (Date.Compare(DateSpan1.FirstDate, DateSpan2.FirstDate) = 0) AndAlso (Date.Compare(DateSpan1.LastDate, DateSpan2.LastDate) = 0) Then _
                Return True
        End Operator
        Public Shared Operator <>(ByVal DateSpan1 As DateSpan, ByVal DateSpan2 As DateSpan) As Boolean
            Return Not DateSpan1 = DateSpan2
        End Operator

        ''' <summary>
        ''' A Nothing span gives 0. Otherwise it returns LastDate's OADate through Value.
        ''' </summary>
        Private Shared Function GetDateSpanValue(ByVal DateSpan As DateSpan) As Integer
            If DateSpan Is Nothing Then Exit Function
            Return DateSpan.Value
        End Function

    End Class


    ''' <summary>
    ''' Carries a single date for an event. It is read-only after construction.
    ''' </summary>
    Public Class DateEventArgs
        Inherits System.EventArgs

        Public ReadOnly [Date] As Date

        Public Sub New(ByVal Value As Date)
            [Date] = Value
        End Sub
    End Class
    ''' <summary>
    ''' Adds a writable Cancel flag that an event handler can set.
    ''' </summary>
    Public Class DateBeforeEventArgs
        Inherits DateEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal Value As Date)
            MyBase.New(Value)
        End Sub
    End Class

    ''' <summary>
    ''' Stores the year both as a number and as a TimeYear. A negative year throws from the TimeYear
    ''' Value setter.
    ''' </summary>
    Public Class YearEventArgs
        Inherits System.EventArgs

        Public ReadOnly Year As Integer
        Public ReadOnly TimeYear As TimeYear

        Public Sub New(ByVal Year As Integer)
            Me.Year = Year
            Me.TimeYear = New TimeYear(Year)
        End Sub
    End Class
    ''' <summary>
    ''' Adds a writable Cancel flag to the year arguments.
    ''' </summary>
    Public Class YearBeforeEventArgs
        Inherits YearEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal Year As Integer)
            MyBase.New(Year)
        End Sub
    End Class

    Public Class SemesterEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Returns 0 when no Semester was given.
        ''' </summary>
        Public ReadOnly Property SemesterValue() As Integer
            Get
                If Not Semester Is Nothing Then SemesterValue = Semester.Value
            End Get
        End Property
        Public ReadOnly Semester As Semester

        Public Sub New(ByVal Semester As Semester)
            Me.Semester = Semester
        End Sub
    End Class
    Public Class SemesterBeforeEventArgs
        Inherits SemesterEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal Semester As Semester)
            MyBase.New(Semester)
        End Sub
    End Class

    Public Class QuarterEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Returns 0 when no Quarter was given.
        ''' </summary>
        Public ReadOnly Property QuarterValue() As Integer
            Get
                If Not Quarter Is Nothing Then QuarterValue = Quarter.Value
            End Get
        End Property
        Public ReadOnly Quarter As Quarter

        Public Sub New(ByVal Quarter As Quarter)
            Me.Quarter = Quarter
        End Sub
    End Class
    Public Class QuarterBeforeEventArgs
        Inherits QuarterEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal Quarter As Quarter)
            MyBase.New(Quarter)
        End Sub
    End Class

    Public Class MonthEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Returns 0 when no Month was given.
        ''' </summary>
        Public ReadOnly Property MonthValue() As Integer
            Get
                If Not Month Is Nothing Then MonthValue = Month.Value
            End Get
        End Property
        Public ReadOnly Month As Month

        Public Sub New(ByVal Month As Month)
            Me.Month = Month
        End Sub
    End Class
    Public Class MonthBeforeEventArgs
        Inherits MonthEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal Month As Month)
            MyBase.New(Month)
        End Sub
    End Class

    Public Class WeekEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Returns 0 when no Week was given.
        ''' </summary>
        Public ReadOnly Property WeekValue() As Integer
            Get
                If Not Week Is Nothing Then WeekValue = Week.Value
            End Get
        End Property
        Public ReadOnly Week As Week

        Public Sub New(ByVal Week As Week)
            Me.Week = Week
        End Sub
    End Class
    Public Class WeekBeforeEventArgs
        Inherits WeekEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal Week As Week)
            MyBase.New(Week)
        End Sub
    End Class

    Public Class DateSpanEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Holds a reference to the span, not a copy. Changes made by a handler reach the caller's
        ''' object.
        ''' </summary>
        Public ReadOnly DateSpan As DateSpan

        Public Sub New(ByVal DateSpan As DateSpan)
            Me.DateSpan = DateSpan
        End Sub
    End Class
    Public Class DateSpanBeforeEventArgs
        Inherits DateSpanEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal DateSpan As DateSpan)
            MyBase.New(DateSpan)
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a System.TimeSpan value for an event.
    ''' </summary>
    Public Class TimeSpanEventArgs
        Inherits System.EventArgs

        Public ReadOnly TimeSpan As TimeSpan

        Public Sub New(ByVal TimeSpan As TimeSpan)
            Me.TimeSpan = TimeSpan
        End Sub
    End Class
    Public Class TimeSpanBeforeEventArgs
        Inherits TimeSpanEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal TimeSpan As TimeSpan)
            MyBase.New(TimeSpan)
        End Sub
    End Class

    Public Class TimeUnitEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Holds any time unit through the ITimeUnit interface.
        ''' </summary>
        Public ReadOnly TimeUnit As ITimeUnit

        Public Sub New(ByVal TimeUnit As ITimeUnit)
            Me.TimeUnit = TimeUnit
        End Sub
    End Class
    Public Class TimeUnitBeforeEventArgs
        Inherits TimeUnitEventArgs
        Public Cancel As Boolean

        Public Sub New(ByVal TimeUnit As ITimeUnit)
            MyBase.New(TimeUnit)
        End Sub
    End Class

    ''' <summary>
    ''' A DateSpan whose ends come from two TimeYear objects. The FirstTimeYear and LastTimeYear
    ''' setters write the base dates through FirstDay and LastDay, and bind each year back to this
    ''' span.
    ''' </summary>
    <Serializable()>
    Public Class YearSpan
        Inherits DateSpan
        'Der Zeitraum wird anhand von Jahren angegeben.

        Public Sub New()
            ' Both years start at 0, so TimeYear.FirstDate and LastDate return Date.MinValue and
            ' the base ends stay unset.
            FirstTimeYear = New TimeYear
            LastTimeYear = New TimeYear
            Fill()
        End Sub
        Public Sub New(ByVal FirstYear As TimeYear, ByVal LastYear As TimeYear)
            Me.FirstTimeYear = FirstYear
            Me.LastTimeYear = LastYear
            Fill()
        End Sub
        Public Sub New(ByVal FirstYear As Integer, ByVal LastYear As Integer)
            Me.FirstTimeYear = New TimeYear(FirstYear)
            Me.LastTimeYear = New TimeYear(LastYear)
            Fill()
        End Sub
        ''' <summary>
        ''' The same TimeYear object becomes the first year, the last year and Year. Fill then sets
        ''' ValidateSpan on it, so later changes to its Value are checked against the span instead
        ''' of being copied into it.
        ''' </summary>
        Public Sub New(ByVal Year As TimeYear)
            mYear = Year
            Me.FirstTimeYear = Year
            Me.LastTimeYear = Year
            Fill()
        End Sub
        Public Sub New(ByVal Year As Integer)
            mYear = New TimeYear(Year)
            Me.FirstTimeYear = mYear
            Me.LastTimeYear = mYear
            Fill()
        End Sub

        ''' <summary>
        ''' Binds the end years and Year to this span, and sets ValidateSpan on Year only. Unless
        ''' they are the same object as Year, the end years keep ValidateSpan False and so report
        ''' changes through DoYearChange.
        ''' </summary>
        Private Sub Fill()
            '------- VERBINDUNG HERSTELLEN ---------
            FirstTimeYear.BoundSpan = Me
            LastTimeYear.BoundSpan = Me
            Year.BoundSpan = Me
            Year.ValidateSpan = True
        End Sub

        Friend Sub DoYearChange()
            ' Called after a bound year has stored its new value. It copies the year boundaries
            ' into the base dates. A year of 0 reads as FirstYear 0, which fails the guard, so the
            ' base date is left as it was.
            If FirstYear > 0 Then MyBase.FirstDate = FirstTimeYear.FirstDate
            If LastYear > 0 Then MyBase.LastDate = LastTimeYear.LastDate
        End Sub

        Private mYear As TimeYear
        ''' <summary>
        ''' Created on first read when no single-year constructor supplied it. It is bound to the
        ''' span and validated by Fill.
        ''' </summary>
        Public ReadOnly Property Year() As TimeYear
            Get
                If mYear Is Nothing Then
                    mYear = New TimeYear()
                End If

                Year = mYear
            End Get
        End Property

        Private mFirstYear As TimeYear
        ''' <summary>
        ''' Setting an end year also writes the base date through FirstDay, which DateSpan members
        ''' read, and binds the year, so a later change of its Value reaches the span. The value must
        ''' not be Nothing.
        ''' </summary>
        Public Property FirstTimeYear() As TimeYear
            Get
                Return mFirstYear
            End Get
            Set(ByVal Value As TimeYear)
                mFirstYear = Value
                Value.BoundSpan = Me
                FirstDay = Value.FirstDay
            End Set
        End Property
        Private mLastYear As TimeYear
        Public Property LastTimeYear() As TimeYear
            Get
                Return mLastYear
            End Get
            Set(ByVal Value As TimeYear)
                mLastYear = Value
                Value.BoundSpan = Me
                LastDay = Value.LastDay
            End Set
        End Property
        ''' <summary>
        ''' The setter makes a new TimeYear, so the previous end-year object is no longer bound to
        ''' this span.
        ''' </summary>
        Public Overloads Property FirstYear() As Integer
            Get
                If Not FirstDate.Equals(Date.MinValue) Then
                    Return FirstDate.Year
                End If
            End Get
            Set(ByVal Value As Integer)
                Dim Year = New TimeYear(Value)
                FirstTimeYear = Year
            End Set
        End Property
        Public Overloads Property LastYear() As Integer
            Get
                If Not LastDate.Equals(Date.MinValue) Then
                    Return LastDate.Year
                End If
            End Get
            Set(ByVal Value As Integer)
                Dim Year = New TimeYear(Value)
                LastTimeYear = Year
            End Set
        End Property

        ''' <summary>
        ''' Reads the year object, not the base field. Code that uses the object as a DateSpan still
        ''' reads the base date, which the setters and DoYearChange keep in step.
        ''' </summary>
        Public Overloads ReadOnly Property FirstDate() As Date
            Get
                Return FirstTimeYear.FirstDate
            End Get
        End Property
        Public Overloads ReadOnly Property LastDate() As Date
            Get
                Return LastTimeYear.LastDate
            End Get
        End Property

        ''' <summary>
        ''' Counts the years, both ends included. For example, 2020..2022 gives 3.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return LastYear - FirstYear + 1
            End Get
        End Property

        ''' <summary>
        ''' Shows the years as numbers. An unset end shows as 0, as in "0..2022".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return FirstYear.ToString & ".." & LastYear.ToString
        End Function
    End Class

    ''' <summary>
    ''' A list that accepts any ITimeUnit.
    ''' </summary>
    Public Class TimeUnitCln
        Inherits List(Of ITimeUnit)

    End Class

    ''' <summary>
    ''' A single calendar year held as an Integer. A value of 0 means empty, and its FirstDate and
    ''' LastDate are Date.MinValue.
    ''' </summary>
    <Serializable()>
    Public Class TimeYear
        Implements ITimeUnit
        'Der Zeitraum entspricht einem Jahr.

        Public Shared DefaultText As String = [To].Language("Jahr", "Anno", "Year")

        ''' <summary>
        ''' Set by YearSpan. When ValidateSpan is False, a change of Value is reported to the span.
        ''' When it is True, the new year must lie inside the span or the setter throws.
        ''' </summary>
        Friend BoundSpan As YearSpan
        Friend ValidateSpan As Boolean

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Writes the backing field directly, so there is no range check and no span notification.
        ''' </summary>
        Public Sub New(ByVal [Date] As Date)
            mYear = [Date].Year
        End Sub
        Public Sub New(ByVal Day As Day)
            Me.New(Day.Value)
        End Sub
        Public Sub New(ByVal YearValue As Integer)
            Value = YearValue
        End Sub

        Public mYear As Integer
        Public Property Value() As Integer
            Get
                Value = mYear
            End Get
            Set(ByVal Value As Integer)
                ' A negative year throws before anything is stored. A span check that fails also
                ' leaves the old year in place.
                If Value < 0 Then Throw New System.Exception("Value is out of range")
                If ValidateSpan Then
                    If Not BoundSpan Is Nothing AndAlso Not BoundSpan.Contains(New TimeYear(Value)) Then
                        Throw New System.Exception("Value is out of range: " & BoundSpan.ToString)
                    End If
                End If
                ' The year is stored before the span is notified, because DoYearChange reads this
                ' object's new dates.
                mYear = Value

                'Wenn unter Kontrolle stehend, so die Änderungen übergeben
                If Not BoundSpan Is Nothing AndAlso Not ValidateSpan Then BoundSpan.DoYearChange()
            End Set
        End Property
        Public ReadOnly Property FirstDate() As Date
            Get
                ' The Integer is tested as a Boolean, so only a non-zero year builds a date. Year
                ' 0 returns the default Date, Date.MinValue, which DateSpan reads as unset.
                If mYear Then
                    Return New Date(mYear, 1, 1)
                End If
            End Get
        End Property
        Public ReadOnly Property LastDate() As Date
            Get
                If mYear Then
                    Return New Date(mYear, 12, 31)
                End If
            End Get
        End Property

        Private mFirstDay As Day
        ''' <summary>
        ''' One Day object is reused and reset on each read, so kept references follow this year's
        ''' value.
        ''' </summary>
        Public ReadOnly Property FirstDay() As Day
            Get
                If mFirstDay Is Nothing Then
                    mFirstDay = New Day(FirstDate)
                Else
                    mFirstDay.Value = FirstDate
                End If
                Return mFirstDay
            End Get
        End Property
        Private mLastDay As Day
        Public ReadOnly Property LastDay() As Day
            Get
                If mLastDay Is Nothing Then
                    mLastDay = New Day(LastDate)
                Else
                    mLastDay.Value = LastDate
                End If
                Return mLastDay
            End Get
        End Property
        Private mFirstWeek As Week
        ''' <summary>
        ''' Reuses one Week, sets this year on it and sets week number 1 on every read.
        ''' </summary>
        Public ReadOnly Property FirstWeek() As Week
            Get
                If mFirstWeek Is Nothing Then mFirstWeek = New Week
                mFirstWeek.Year = Me
                mFirstWeek.Value = 1
                FirstWeek = mFirstWeek
            End Get
        End Property
        Private mLastWeek As Week
        Public ReadOnly Property LastWeek() As Week
            Get
                ' Takes the date from Dates.FirstFourDayWeekMonday for the following year, moves
                ' back seven days, and uses the week number of that date as the last week.
                Dim D = Dates.FirstFourDayWeekMonday(Value + 1).AddDays(-7)
                If mLastWeek Is Nothing Then mLastWeek = New Week
                mLastWeek.Year = Me
                mLastWeek.Value = Week.Of(D)
                LastWeek = mLastWeek
            End Get
        End Property

        ''' <summary>
        ''' A new, unbound span from 1 Jan to 31 Dec of this year. Changes to it do not reach this
        ''' TimeYear.
        ''' </summary>
        Public ReadOnly Property DateSpan() As DateSpan
            Get
                Return New DateSpan(FirstDate, LastDate)
            End Get
        End Property

        Public Shared Function FirstDateOf(ByVal Year As Integer) As Date
            Return New Date(Year, 1, 1)
        End Function
        Public Shared Function LastDateOf(ByVal Year As Integer) As Date
            Return New Date(Year, 12, 31)
        End Function
        Public Shared Function FirstDateOf(ByVal [Date] As Date) As Date
            Return New Date([Date].Year, 1, 1)
        End Function
        Public Shared Function LastDateOf(ByVal [Date] As Date) As Date
            Return New Date([Date].Year, 12, 31)
        End Function
        Public Shared Function FirstDayOf(ByVal Day As Day) As Day
            Return New Day(FirstDateOf(Day.Value))
        End Function
        Public Shared Function LastDayOf(ByVal Day As Day) As Day
            Return New Day(LastDateOf(Day.Value))
        End Function

        Public ReadOnly Property Text() As String
            Get
                Return mYear.ToString
            End Get
        End Property

        Public Shared Function [Of](ByVal [Date] As Date) As Integer
            [Of] = [Date].Year
        End Function
        Public Shared Function [Of](ByVal Day As Day) As Integer
            [Of] = [Of](Day.Value)
        End Function

        Public Shared Function TextOf(ByVal [Date] As Date) As String
            TextOf = [Date].Year.ToString
        End Function
        Public Shared Function TextOf(ByVal Day As Day) As String
            TextOf = TextOf(Day.Value)
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
        Public Function Name() As String
            Return cc.Country.Text.Time.Year(Application.LanguageId)
        End Function
        Public Function Name(ByVal LanguageId As cc.World.LanguageIds) As String
            Return cc.Country.Text.Time.Year(LanguageId)
        End Function

        ''' <summary>
        ''' Each comparison treats a Nothing operand as year 0. For example, Nothing = New
        ''' TimeYear() is True.
        ''' </summary>
        Public Shared Operator <(ByVal Year1 As TimeYear, ByVal Year2 As TimeYear) As Boolean
            Return GetYearValue(Year1) < GetYearValue(Year2)
        End Operator
        Public Shared Operator >(ByVal Year1 As TimeYear, ByVal Year2 As TimeYear) As Boolean
            Return GetYearValue(Year1) > GetYearValue(Year2)
        End Operator
        Public Shared Operator <=(ByVal Year1 As TimeYear, ByVal Year2 As TimeYear) As Boolean
            Return GetYearValue(Year1) <= GetYearValue(Year2)
        End Operator
        Public Shared Operator >=(ByVal Year1 As TimeYear, ByVal Year2 As TimeYear) As Boolean
            Return GetYearValue(Year1) >= GetYearValue(Year2)
        End Operator
        Public Shared Operator =(ByVal Year1 As TimeYear, ByVal Year2 As TimeYear) As Boolean
            Return GetYearValue(Year1) = GetYearValue(Year2)
        End Operator
        Public Shared Operator <>(ByVal Year1 As TimeYear, ByVal Year2 As TimeYear) As Boolean
            Return GetYearValue(Year1) <> GetYearValue(Year2)
        End Operator
        Private Shared Function GetYearValue(ByVal Year As TimeYear) As Integer
            If Year Is Nothing Then Exit Function
            Return Year.Value
        End Function
        ''' <summary>
        ''' Changes the left operand through its Value setter and returns the same object. After b =
        ''' a + 1, both a and b refer to one object holding the new year, and the range check and
        ''' span notification still apply.
        ''' </summary>
        Public Shared Operator +(ByVal Year As TimeYear, ByVal Years As Integer) As TimeYear
            Year.Value += Years
            Return Year
        End Operator
        Public Shared Operator -(ByVal Year As TimeYear, ByVal Years As Integer) As TimeYear
            Year.Value -= Years
            Return Year
        End Operator

        Public Function Incr() As Integer Implements ITimeUnit.Incr
            Return Incr(1)
        End Function
        ''' <summary>
        ''' Goes through the Value setter, so a negative result or a year outside a validating span
        ''' throws.
        ''' </summary>
        Public Function Incr(ByVal Value As Integer) As Integer Implements ITimeUnit.Incr
            Me.Value += Value
            Incr = Me.Value
        End Function

        ''' <summary>
        ''' Works on an unbound clone, so this year and any span it belongs to stay unchanged.
        ''' </summary>
        Public Function Add(ByVal Value As Integer) As TimeYear
            Dim Year As TimeYear = Clone()
            Year.Incr(Value)
            Return Year
        End Function
        ''' <summary>
        ''' Reading this default property sets this object's year and returns the object itself.
        ''' y(2020) changes y.
        ''' </summary>
        Default Public ReadOnly Property From(ByVal Year As Integer) As TimeYear
            Get
                Value = Year
                Return Me
            End Get
        End Property
        Default Public ReadOnly Property From(ByVal [Date] As Date) As TimeYear
            Get
                Value = [Date].Year
                Return Me
            End Get
        End Property

        Public Function Clone() As TimeYear
            Return New TimeYear(Value)
        End Function

        Public Property Year() As TimeYear
            Get
                Return Me
            End Get
            Set(ByVal Value As TimeYear)
                Me.Value = Value.Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing for an Integer is 0, so only year 0 counts as empty.
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return (mYear = Nothing)
            End Get
        End Property

        Public ReadOnly Property UnitType() As TimeUnits Implements ITimeUnit.UnitType
            Get
                Return TimeUnits.Year
            End Get
        End Property

        ''' <summary>
        ''' Each of these collections is created once and refilled from this year's first and last
        ''' date on every read.
        ''' </summary>
        Private mSemesters As Semesters
        Public ReadOnly Property Semesters() As Semesters
            Get
                If mSemesters Is Nothing Then mSemesters = New Semesters
                mSemesters.From(FirstDate, LastDate)
                Return mSemesters
            End Get
        End Property
        Private mQuarters As Quarters
        Public ReadOnly Property Quarters() As Quarters
            Get
                If mQuarters Is Nothing Then mQuarters = New Quarters
                mQuarters.From(FirstDate, LastDate)
                Return mQuarters
            End Get
        End Property
        Private mBimesters As Bimesters
        Public ReadOnly Property Bimesters() As Bimesters
            Get
                If mBimesters Is Nothing Then mBimesters = New Bimesters
                mBimesters.From(FirstDate, LastDate)
                Return mBimesters
            End Get
        End Property
        ''' <summary>
        ''' Like Semesters, the cached Months collection is refilled on every read, so a kept
        ''' reference follows this year's current value.
        ''' </summary>
        Private mMonths As Months
        Public ReadOnly Property Months() As Months
            Get
                If mMonths Is Nothing Then mMonths = New Months
                mMonths.From(FirstDate, LastDate)
                Return mMonths
            End Get
        End Property
        Private mWeeks As Weeks
        Public ReadOnly Property Weeks() As Weeks
            Get
                If mWeeks Is Nothing Then mWeeks = New Weeks
                mWeeks.From(FirstDate, LastDate)
                Return mWeeks
            End Get
        End Property
        ''' <summary>
        ''' Like the other collections, the cached Days object is refilled from the current year's
        ''' dates on every read.
        ''' </summary>
        Private mDays As Days
        Public ReadOnly Property Days() As Days
            Get
                If mDays Is Nothing Then mDays = New Days
                mDays.From(FirstDate, LastDate)
                Return mDays
            End Get
        End Property
    End Class
End Namespace
