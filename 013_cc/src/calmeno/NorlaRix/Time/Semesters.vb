' Models three ways of dividing a year: halves, quarters and two-month periods. Each is a mutable
' object holding a year plus an index, and each has a List-based companion that collects the
' periods inside a date range. Every unit maps a month to its index by integer division, with
' (Month+5)\6, (Month+2)\3 or (Month+1)\2, and maps the index back to first and last dates. Those
' dates drive comparison, arithmetic and the nested period lists. Several properties reuse one
' cached child object per instance and refresh it on every read, so all callers share that object.
' The + and - operators and the From properties change the instance itself, while Add works on a
' clone.
Imports cc
Namespace NorlaRix.Time
''' <summary>
''' Half-year unit stored as YearNum plus an index that the Value setter keeps in 1..2; the
''' constructors and Incr write the index field directly, without that check.
''' </summary>
<Serializable()>
Public Class Semester : Implements ITimeUnit
    ''' <summary>
    ''' Public and unchecked. Zero is what IsEmpty treats as unset, and FirstDate throws for it
    ''' because Date needs a year of at least 1.
    ''' </summary>
    Public YearNum As Integer
    Private mYear As TimeYear
    Private mSemester As Integer
    ''' <summary>
    ''' Shared text built once when the type initializes, so Text keeps this wording unless the
    ''' field is reassigned; Name instead looks the language up on each call.
    ''' </summary>
    Public Shared DefaultText As String = [To].Language("Semester", "Semestre", "Semester")

    ''' <summary>
    ''' Leaves YearNum and the index at 0, so IsEmpty is true, and FirstDate and LastDate throw
    ''' until both are set.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(Date1 As Date)
        YearNum = Date1.Year
        ' Maps months 1-6 to 1 and months 7-12 to 2: June gives (6+5)\6 = 1, July gives (7+5)\6 =
        ' 2.
        mSemester = (Date1.Month + 5) \ 6
    End Sub

    Sub New(Day1 As Day)
        Me.New(Day1.Value)
    End Sub

    ''' <summary>
    ''' Stores both values as given, without the range check of the Value setter.
    ''' </summary>
    Sub New(YearNum As Integer, Semester As Integer)
        Me.YearNum = YearNum
        mSemester = Semester
    End Sub


    ''' <summary>
    ''' One TimeYear per instance is reused: each read overwrites its Value with YearNum, so a
    ''' reference kept from an earlier read changes too. The setter keeps the passed object and
    ''' copies its Value into YearNum.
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
            Return mSemester
        End Get
        Set(value As Integer)
            ' Any value outside 1..2 throws a general Exception whose message carries the rejected
            ' value.
            If value > 2 Or value < 1 Then Throw New Exception("Value is out of range: (" + value.ToString + ") 1..2")
            mSemester = value
        End Set
    End Property


    ReadOnly Property FirstDate As Date
        Get
            ' Index 1 gives 1 January and index 2 gives 1 July.
            Return New Date(YearNum, (mSemester * 6) - 5, 1)
        End Get
    End Property


    ReadOnly Property LastDate As Date
        Get
            ' Index 1 ends on 30 June and index 2 on 31 December; DaysInMonth supplies the day
            ' number.
            Dim iMonth As Integer = mSemester * 6
            Return New Date(YearNum, iMonth, Date.DaysInMonth(YearNum, iMonth))
        End Get
    End Property

    Private mFirstDay As Day
    ''' <summary>
    ''' Returns the same Day object on every read, refreshed from FirstDate each time, so earlier
    ''' holders see the update.
    ''' </summary>
    ReadOnly Property FirstDay As Day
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
    ''' <summary>
    ''' Same reuse pattern as FirstDay, refreshed from LastDate.
    ''' </summary>
    ReadOnly Property LastDay As Day
        Get
            If mLastDay Is Nothing Then
                mLastDay = New Day(LastDate)
            Else
                mLastDay.Value = LastDate
            End If
            Return mLastDay
        End Get
    End Property

    ''' <summary>
    ''' Unlike FirstDay, builds a new DateSpan from both bounds on every read.
    ''' </summary>
    ReadOnly Property DateSpan As DateSpan
        Get
            Return New DateSpan(FirstDate, LastDate)
        End Get
    End Property

    'Time base functions
    '****************************************************


    Shared Function FirstDateOf(Date1 As Date) As Date
        ' Builds a throwaway semester for the date and takes its bound: 15 Sep 2021 gives 1 Jul
        ' 2021.
        Return (New Semester(Date1)).FirstDate
    End Function

    Shared Function LastDateOf(Date1 As Date) As Date
        ' 15 Mar 2021 gives 30 Jun 2021.
        Return (New Semester(Date1)).LastDate
    End Function

    Shared Function FirstDayOf(Day1 As Day) As Day
        ' Returns a new Day each call, unlike the cached FirstDay property.
        Return New Day(FirstDateOf(Day1.Value))
    End Function

    Shared Function LastDayOf(Day1 As Day) As Day
        Return New Day(LastDateOf(Day1.Value))
    End Function


    Shared Function SemesterOf(Date1 As Date) As Semester
        Return New Semester(Date1)
    End Function
    '****************************************************

    ReadOnly Property Text As String
        Get
            ' Output is DefaultText, a space, the index, a slash and the year; index 2 of 2021
            ' ends in "2/2021".
            Return DefaultText + " " + CStr(mSemester) + "/" + CStr(YearNum)
        End Get
    End Property


    ''' <summary>
    ''' Returns the index only, without the year, using the same formula as the date constructor.
    ''' </summary>
    Shared Function [Of](Date1 As Date) As Integer
        Return (Date1.Month + 5) \ 6
    End Function

    Shared Function [Of](Day1 As Day) As Integer
        Return [Of](Day1.Value)
    End Function

    ''' <summary>
    ''' Expects a month number 1..12 and does not check it; values outside that range give indices
    ''' outside 1..2, e.g. 0 gives 0. Semesters.From relies on this overload.
    ''' </summary>
    Shared Function [Of](MonthValue As Integer) As Integer
        Return (MonthValue + 5) \ 6
    End Function

    Shared Function TextOf(Date1 As Date) As String
        ' Goes through ToString and therefore Text.
        Return (New Semester(Date1)).ToString
    End Function

    Shared Function TextOf(Day1 As Day) As String
        Return TextOf(Day1.Value)
    End Function

    Overrides Function ToString() As String
        Return Text
    End Function

    Function Name() As String
        ' Reads the language from Application.LanguageId at each call.
        Return Country.Text.Time.Semester(Application.LanguageId)
    End Function

    Function Name(Language As World.LanguageIds) As String
        Return Country.Text.Time.Semester(Language)
    End Function

    '-- Operators
    '-------------------------------------------------
#Region "Operators"

    Public Shared Operator <(Semester1 As Semester, Semester2 As Semester) As Boolean
        ' Comparisons order semesters by their first date, so both year and index count: 2/2020 <
        ' 1/2021 because 1 Jul 2020 precedes 1 Jan 2021.
        Return (GetSemesterFirstDate(Semester1) < GetSemesterFirstDate(Semester2))
    End Operator

    Public Shared Operator >(Semester1 As Semester, Semester2 As Semester) As Boolean
        Return (GetSemesterFirstDate(Semester1) > GetSemesterFirstDate(Semester2))
    End Operator

    Public Shared Operator <=(Semester1 As Semester, Semester2 As Semester) As Boolean
        Return (GetSemesterFirstDate(Semester1) <= GetSemesterFirstDate(Semester2))
    End Operator

    Public Shared Operator >=(Semester1 As Semester, Semester2 As Semester) As Boolean
        Return (GetSemesterFirstDate(Semester1) >= GetSemesterFirstDate(Semester2))
    End Operator

    Public Shared Operator =(Semester1 As Semester, Semester2 As Semester) As Boolean
        ' Compares first dates, so two distinct instances with the same year and index are equal,
        ' and two Nothing operands are equal as well.
        Return (GetSemesterFirstDate(Semester1) = GetSemesterFirstDate(Semester2))
    End Operator

    Public Shared Operator <>(Semester1 As Semester, Semester2 As Semester) As Boolean
        Return (GetSemesterFirstDate(Semester1) <> GetSemesterFirstDate(Semester2))
    End Operator

    ''' <summary>
    ''' For Nothing, the function ends without Return and yields the default Date (1 Jan 0001), so
    ''' Nothing sorts before every real semester.
    ''' </summary>
    Private Shared Function GetSemesterFirstDate(Semester As Semester) As Date
        If Not Semester Is Nothing Then
            Return Semester.FirstDate
        End If
    End Function


    ''' <summary>
    ''' Changes the left operand and returns that same object, so after s2 = s1 + 1 both variables
    ''' refer to one moved object. It moves in whole months from the first date: 2/2020 + 1 gives 1
    ''' Jul 2020 + 6 months = 1 Jan 2021, index 1 of 2021.
    ''' </summary>
    Public Shared Operator +(Semester As Semester, Semesters As Integer) As Semester
        Dim Date1 As Date = Semester.FirstDate
        Date1 = Date1.AddMonths(Semesters * 6)
        Semester.YearNum = Date1.Year
        Semester.mSemester = (Date1.Month + 5) \ 6
        Return Semester
    End Operator

    Public Shared Operator -(Semester As Semester, Semesters As Integer) As Semester
        Dim Date1 As Date = Semester.FirstDate
        ' Negates the count before scaling: 1/2021 - 1 gives 1 Jan 2021 - 6 months = 1 Jul 2020,
        ' index 2 of 2020.
        Date1 = Date1.AddMonths(-Semesters * 6)
        Semester.YearNum = Date1.Year
        Semester.mSemester = (Date1.Month + 5) \ 6
        Return Semester
    End Operator


    ''' <summary>
    ''' Steps this instance forward by one semester.
    ''' </summary>
    Function Incr() As Integer Implements ITimeUnit.Incr
        Return Incr(1)
    End Function

    ''' <summary>
    ''' Adds to the raw index, then wraps it into 1..2, carrying whole years. From 2/2020 with Value
    ''' 3, the index goes 5, 3, 1 while the year reaches 2022. Returns the new index, not the
    ''' object.
    ''' </summary>
    Function Incr(Value As Integer) As Integer Implements ITimeUnit.Incr

        mSemester += Value

        While (mSemester > 2)
            mSemester -= 2
            YearNum += 1
        End While

        ' Runs only for zero or negative results: index 1 stepped by -1 gives 0, which becomes 2
        ' of the previous year.
        While (mSemester < 1)
            mSemester += 2
            YearNum -= 1
        End While

        Return Me.Value
    End Function


    ''' <summary>
    ''' Steps a clone, so this instance keeps its period; the + operator moves the instance itself.
    ''' </summary>
    Function Add(Value As Integer) As Semester
        Dim MyCopy As Semester = Clone()
        MyCopy.Incr(Value)
        Return MyCopy
    End Function
#End Region

    ''' <summary>
    ''' Default property, so s(2) sets the index of s itself, with the 1..2 check, and returns that
    ''' same instance rather than a new one.
    ''' </summary>
    Default ReadOnly Property From(Semester As Integer) As Semester
        Get
            Value = Semester
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Re-points this instance to the semester containing the date; the year is set before the
    ''' checked index.
    ''' </summary>
    Default ReadOnly Property From(Date1 As Date) As Semester
        Get
            YearNum = Date1.Year
            Value = (Date1.Month + 5) \ 6
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Copies only the year and index, so the cached Year, Day and list objects are not shared with
    ''' the copy.
    ''' </summary>
    Function Clone() As Semester

        Return New Semester(YearNum, Value)

    End Function


    ''' <summary>
    ''' True only when YearNum is 0, as the parameterless constructor leaves it; the index is not
    ''' examined.
    ''' </summary>
    ReadOnly Property IsEmpty() As Boolean
        Get
            Return YearNum = 0
        End Get
    End Property

#Region "Time Structure"

    ReadOnly Property UnitType As TimeUnits Implements ITimeUnit.UnitType
        Get
            Return TimeUnits.Semester
        End Get
    End Property


    Private mQuarters As Quarters
    ''' <summary>
    ''' One cached list, refilled from this semester's bounds on every read, so a held reference
    ''' follows the instance's current period; for index 2 it holds quarters 3 and 4.
    ''' </summary>
    ReadOnly Property Quarters As Quarters
        Get
            If mQuarters Is Nothing Then mQuarters = New Quarters
            mQuarters.From(FirstDate, LastDate)
            Return mQuarters
        End Get
    End Property

    Private mBimesters As Bimesters
    ReadOnly Property Bimesters As Bimesters
        Get
            If mBimesters Is Nothing Then mBimesters = New Bimesters
            mBimesters.From(FirstDate, LastDate)
            Return mBimesters
        End Get
    End Property

    Private mMonths As Months
    ReadOnly Property Months As Months
        Get
            If mMonths Is Nothing Then mMonths = New Months
            mMonths.From(FirstDate, LastDate)
            Return mMonths
        End Get
    End Property


    Private mWeeks As Weeks
    ReadOnly Property Weeks As Weeks
        Get
            If mWeeks Is Nothing Then mWeeks = New Weeks
            mWeeks.From(FirstDate, LastDate)
            Return mWeeks
        End Get
    End Property


    Private mDays As Days
    ReadOnly Property Days As Days
        Get
            If mDays Is Nothing Then mDays = New Days
            mDays.From(FirstDate, LastDate)
            Return mDays
        End Get
    End Property
#End Region


End Class

''' <summary>
''' List of semesters that From fills, replacing any existing content.
''' </summary>
<Serializable()>
Public Class Semesters : Inherits List(Of Semester)

    Sub New()

    End Sub

    ''' <summary>
    ''' Clears the list, then walks from OfDate's month to ToDate's month in steps of six, adding
    ''' one semester per step. Every element takes OfDate's year, and an end month earlier than the
    ''' start month leaves the list empty. From 1 Jan to 31 Dec, months 1 and 7 give semesters 1 and
    ''' 2.
    ''' </summary>
    Sub From(OfDate As Date, ToDate As Date)

        Me.Clear()

        Dim iMonthFirst As Integer = OfDate.Month

        Dim iMonthLast As Integer = ToDate.Month

        For i As Integer = iMonthFirst To iMonthLast Step 6
            Me.Add(New Semester(OfDate.Year, Semester.[Of](i)))
        Next

    End Sub

End Class

''' <summary>
''' Quarter-year unit with the same layout and behavior as Semester, using indices 1..4 and
''' three-month steps.
''' </summary>
<Serializable()>
Public Class Quarter : Implements ITimeUnit
    Public YearNum As Integer
    Private mYear As TimeYear
    Private mQuarter As Integer
    Public Shared DefaultText As String = [To].Language("Quartal", "Trimestre", "Quarter")

    Sub New()
    End Sub

    Sub New(Date1 As Date)
        YearNum = Date1.Year
        ' Month 5 gives (5+2)\3 = 2, and month 12 gives 4.
        mQuarter = (Date1.Month + 2) \ 3
    End Sub

    Sub New(Day1 As Day)
        Me.New(Day1.Value)
    End Sub

    Sub New(YearNum As Integer, Quarter As Integer)
        Me.YearNum = YearNum
        mQuarter = Quarter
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
            Return mQuarter
        End Get
        Set(value As Integer)
            ' The 1..4 range is enforced only in this setter.
            If value > 4 Or value < 1 Then Throw New Exception("Value is out of range: (" + value.ToString + ") (1..4")
            mQuarter = value
        End Set
    End Property


    ReadOnly Property FirstDate As Date
        Get
            ' Index 2 gives 1 April and index 4 gives 1 October.
            Return New Date(YearNum, (mQuarter * 3) - 2, 1)
        End Get
    End Property


    ReadOnly Property LastDate As Date
        Get
            ' Index 1 ends on 31 March and index 2 on 30 June.
            Dim iMonth As Integer = mQuarter * 3
            Return New Date(YearNum, iMonth, Date.DaysInMonth(YearNum, iMonth))
        End Get
    End Property

    Private mFirstDay As Day
    ReadOnly Property FirstDay As Day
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
    ReadOnly Property LastDay As Day
        Get
            If mLastDay Is Nothing Then
                mLastDay = New Day(LastDate)
            Else
                mLastDay.Value = LastDate
            End If
            Return mLastDay
        End Get
    End Property

    ReadOnly Property DateSpan As DateSpan
        Get
            Return New DateSpan(FirstDate, LastDate)
        End Get
    End Property

    'Time base functions
    '****************************************************
    Shared Function FirstDateOf(Date1 As Date) As Date
        Return (New Quarter(Date1)).FirstDate
    End Function

    Shared Function LastDateOf(Date1 As Date) As Date
        Return (New Quarter(Date1)).LastDate
    End Function

    Shared Function FirstDayOf(Day1 As Day) As Day
        Return New Day(FirstDateOf(Day1.Value))
    End Function

    Shared Function LastDayOf(Day1 As Day) As Day
        Return New Day(LastDateOf(Day1.Value))
    End Function

    Shared Function QuarterOf(Date1 As Date) As Quarter
        Return New Quarter(Date1)
    End Function
    '****************************************************

    ReadOnly Property Text As String
        Get
            Return DefaultText + " " + CStr(mQuarter) + "/" + CStr(YearNum)
        End Get
    End Property

    ''' <summary>
    ''' Uses the language-specific Name rather than the shared DefaultText, so the result can differ
    ''' from Text.
    ''' </summary>
    ReadOnly Property Text(Language As World.LanguageIds) As String
        Get
            Return Name(Language) + " " + CStr(mQuarter) + "/" + CStr(YearNum)
        End Get
    End Property

    Shared Function [Of](Date1 As Date) As Integer
        Return (Date1.Month + 2) \ 3
    End Function

    Shared Function [Of](Day1 As Day) As Integer
        Return [Of](Day1.Value)
    End Function

    ''' <summary>
    ''' Maps months 1..12 to 1..4: month 3 gives 1, month 4 gives 2.
    ''' </summary>
    Shared Function [Of](MonthValue As Integer) As Integer
        Return (MonthValue + 2) \ 3
    End Function

    Shared Function TextOf(Date1 As Date) As String
        Return (New Quarter(Date1)).ToString
    End Function

    Shared Function TextOf(Day1 As Day) As String
        Return TextOf(Day1.Value)
    End Function

    Overrides Function ToString() As String
        Return Text
    End Function

    Function Name() As String
        Return Country.Text.Time.Quarter(Application.LanguageId)
    End Function

    Function Name(Language As World.LanguageIds) As String
        Return Country.Text.Time.Quarter(Language)
    End Function

    '-- Operators
    '-------------------------------------------------
#Region "Operators"

    Public Shared Operator <(Quarter1 As Quarter, Quarter2 As Quarter) As Boolean
        Return (GetQuarterFirstDate(Quarter1) < GetQuarterFirstDate(Quarter2))
    End Operator

    Public Shared Operator >(Quarter1 As Quarter, Quarter2 As Quarter) As Boolean
        Return (GetQuarterFirstDate(Quarter1) > GetQuarterFirstDate(Quarter2))
    End Operator

    Public Shared Operator <=(Quarter1 As Quarter, Quarter2 As Quarter) As Boolean
        Return (GetQuarterFirstDate(Quarter1) <= GetQuarterFirstDate(Quarter2))
    End Operator

    Public Shared Operator >=(Quarter1 As Quarter, Quarter2 As Quarter) As Boolean
        Return (GetQuarterFirstDate(Quarter1) >= GetQuarterFirstDate(Quarter2))
    End Operator

    Public Shared Operator =(Quarter1 As Quarter, Quarter2 As Quarter) As Boolean
        Return (GetQuarterFirstDate(Quarter1) = GetQuarterFirstDate(Quarter2))
    End Operator

    Public Shared Operator <>(Quarter1 As Quarter, Quarter2 As Quarter) As Boolean
        Return (GetQuarterFirstDate(Quarter1) <> GetQuarterFirstDate(Quarter2))
    End Operator

    Private Shared Function GetQuarterFirstDate(Quarter As Quarter) As Date
        If Not Quarter Is Nothing Then
            Return Quarter.FirstDate
        End If
    End Function


    ''' <summary>
    ''' Changes the left operand, as Semester's + does: 4/2020 + 1 gives 1 Oct 2020 + 3 months = 1
    ''' Jan 2021, quarter 1 of 2021.
    ''' </summary>
    Public Shared Operator +(Quarter As Quarter, Quarters As Integer) As Quarter
        Dim Date1 As Date = Quarter.FirstDate
        Date1 = Date1.AddMonths(Quarters * 3)
        Quarter.YearNum = Date1.Year
        Quarter.mQuarter = (Date1.Month + 2) \ 3
        Return Quarter
    End Operator

    Public Shared Operator -(Quarter As Quarter, Quarters As Integer) As Quarter
        Dim Date1 As Date = Quarter.FirstDate
        Date1 = Date1.AddMonths(-Quarters * 3)
        Quarter.YearNum = Date1.Year
        Quarter.mQuarter = (Date1.Month + 2) \ 3
        Return Quarter
    End Operator


    Function Incr() As Integer Implements ITimeUnit.Incr
        Return Incr(1)
    End Function

    ''' <summary>
    ''' Wraps into 1..4 with a year carry: from 3/2020 with Value 6, the index goes 9, 5, 1 and the
    ''' year reaches 2022.
    ''' </summary>
    Function Incr(Value As Integer) As Integer Implements ITimeUnit.Incr

        mQuarter += Value

        While (mQuarter > 4)
            mQuarter -= 4
            YearNum += 1
        End While

        While (mQuarter < 1)
            mQuarter += 4
            YearNum -= 1
        End While

        Return Me.Value
    End Function


    Function Add(Value As Integer) As Quarter
        Dim MyCopy As Quarter = Clone()
        MyCopy.Incr(Value)
        Return MyCopy
    End Function
#End Region

    ''' <summary>
    ''' Not a default property, unlike in Semester and Bimester, so callers write q.From(3); it
    ''' still changes and returns the same instance.
    ''' </summary>
    ReadOnly Property From(Quarter As Integer) As Quarter
        Get
            Value = Quarter
            Return Me
        End Get
    End Property


    ReadOnly Property From(Date1 As Date) As Quarter
        Get
            YearNum = Date1.Year
            Value = (Date1.Month + 2) \ 3
            Return Me
        End Get
    End Property


    Function Clone() As Quarter

        Return New Quarter(YearNum, Value)

    End Function

    ReadOnly Property IsEmpty() As Boolean
        Get
            Return YearNum = 0
        End Get
    End Property


#Region "Time Structure"

    ReadOnly Property UnitType As TimeUnits Implements ITimeUnit.UnitType
        Get
            Return TimeUnits.Quarter
        End Get
    End Property

    Private mMonths As Months
    ReadOnly Property Months As Months
        Get
            If mMonths Is Nothing Then mMonths = New Months
            mMonths.From(FirstDate, LastDate)
            Return mMonths
        End Get
    End Property


    Private mWeeks As Weeks
    ReadOnly Property Weeks As Weeks
        Get
            If mWeeks Is Nothing Then mWeeks = New Weeks
            mWeeks.From(FirstDate, LastDate)
            Return mWeeks
        End Get
    End Property


    Private mDays As Days
    ReadOnly Property Days As Days
        Get
            If mDays Is Nothing Then mDays = New Days
            mDays.From(FirstDate, LastDate)
            Return mDays
        End Get
    End Property
#End Region

End Class

<Serializable()>
Public Class Quarters : Inherits List(Of Quarter)

    Sub New()

    End Sub

    ''' <summary>
    ''' Steps by three months from OfDate's month: 1 Apr to 30 Jun adds quarter 2 alone, and 1 Jul
    ''' to 31 Dec adds quarters 3 and 4.
    ''' </summary>
    Sub From(OfDate As Date, ToDate As Date)

        Me.Clear()

        Dim iMonthFirst As Integer = OfDate.Month

        Dim iMonthLast As Integer = ToDate.Month

        For i As Integer = iMonthFirst To iMonthLast Step 3
            Me.Add(New Quarter(OfDate.Year, Quarter.[Of](i)))
        Next

    End Sub

End Class


''' <summary>
''' Two-month unit with indices 1..6, following the same pattern as Semester and Quarter.
''' </summary>
<Serializable()>
Public Class Bimester : Implements ITimeUnit
    Public YearNum As Integer
    Private mYear As TimeYear
    Private mBimester As Integer
    Public Shared DefaultText As String = [To].Language("Bimester", "Bimestere", "Bimester")

    Sub New()
    End Sub

    Sub New(Date1 As Date)
        YearNum = Date1.Year
        ' Month 4 gives (4+1)\2 = 2, and month 12 gives 6.
        mBimester = (Date1.Month + 1) \ 2
    End Sub

    Sub New(Day1 As Day)
        Me.New(Day1.Value)
    End Sub

    Sub New(YearNum As Integer, Bimester As Integer)
        Me.YearNum = YearNum
        mBimester = Bimester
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
            Return mBimester
        End Get
        Set(value As Integer)
            If value > 6 Or value < 1 Then Throw New Exception("Value is out of range: (" + value.ToString + ") 1..6")
            mBimester = value
        End Set
    End Property


    ReadOnly Property FirstDate As Date
        Get
            ' Index 2 gives 1 March and index 6 gives 1 November.
            Return New Date(YearNum, (mBimester * 2) - 1, 1)
        End Get
    End Property


    ReadOnly Property LastDate As Date
        Get
            ' Index 1 ends in February, where DaysInMonth gives 29 in leap years and 28 otherwise.
            Dim iMonth As Integer = mBimester * 2
            Return New Date(YearNum, iMonth, Date.DaysInMonth(YearNum, iMonth))
        End Get
    End Property

    Private mFirstDay As Day
    ReadOnly Property FirstDay As Day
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
    ReadOnly Property LastDay As Day
        Get
            If mLastDay Is Nothing Then
                mLastDay = New Day(LastDate)
            Else
                mLastDay.Value = LastDate
            End If
            Return mLastDay
        End Get
    End Property

    ReadOnly Property DateSpan As DateSpan
        Get
            Return New DateSpan(FirstDate, LastDate)
        End Get
    End Property

    'Time base functions
    '****************************************************


    Shared Function FirstDateOf(Date1 As Date) As Date
        Return (New Bimester(Date1)).FirstDate
    End Function

    Shared Function LastDateOf(Date1 As Date) As Date
        Return (New Bimester(Date1)).LastDate
    End Function

    Shared Function FirstDayOf(Day1 As Day) As Day
        Return New Day(FirstDateOf(Day1.Value))
    End Function

    Shared Function LastDayOf(Day1 As Day) As Day
        Return New Day(LastDateOf(Day1.Value))
    End Function


    Shared Function BimesterOf(Date1 As Date) As Bimester
        Return New Bimester(Date1)
    End Function
    '****************************************************


    ReadOnly Property Text As String
        Get
            Return DefaultText + " " + CStr(mBimester) + "/" + CStr(YearNum)
        End Get
    End Property


    Shared Function [Of](Date1 As Date) As Integer
        Return (Date1.Month + 1) \ 2
    End Function

    Shared Function [Of](Day1 As Day) As Integer
        Return [Of](Day1.Value)
    End Function

    Shared Function [Of](MonthValue As Integer) As Integer
        Return (MonthValue + 1) \ 2
    End Function

    Shared Function TextOf(Date1 As Date) As String
        Return (New Bimester(Date1)).ToString
    End Function

    Shared Function TextOf(Day1 As Day) As String
        Return TextOf(Day1.Value)
    End Function

    Overrides Function ToString() As String
        Return Text
    End Function

    Function Name() As String
        Return Country.Text.Time.Bimester(Application.LanguageId)
    End Function

    Function Name(Language As World.LanguageIds) As String
        Return Country.Text.Time.Bimester(Language)
    End Function

    '-- Operators
    '-------------------------------------------------
#Region "Operators"

    Public Shared Operator <(Bimester1 As Bimester, Bimester2 As Bimester) As Boolean
        Return (GetBimesterFirstDate(Bimester1) < GetBimesterFirstDate(Bimester2))
    End Operator

    Public Shared Operator >(Bimester1 As Bimester, Bimester2 As Bimester) As Boolean
        Return (GetBimesterFirstDate(Bimester1) > GetBimesterFirstDate(Bimester2))
    End Operator

    Public Shared Operator <=(Bimester1 As Bimester, Bimester2 As Bimester) As Boolean
        Return (GetBimesterFirstDate(Bimester1) <= GetBimesterFirstDate(Bimester2))
    End Operator

    Public Shared Operator >=(Bimester1 As Bimester, Bimester2 As Bimester) As Boolean
        Return (GetBimesterFirstDate(Bimester1) >= GetBimesterFirstDate(Bimester2))
    End Operator

    Public Shared Operator =(Bimester1 As Bimester, Bimester2 As Bimester) As Boolean
        Return (GetBimesterFirstDate(Bimester1) = GetBimesterFirstDate(Bimester2))
    End Operator

    Public Shared Operator <>(Bimester1 As Bimester, Bimester2 As Bimester) As Boolean
        Return (GetBimesterFirstDate(Bimester1) <> GetBimesterFirstDate(Bimester2))
    End Operator

    Private Shared Function GetBimesterFirstDate(Bimester As Bimester) As Date
        If Not Bimester Is Nothing Then
            Return Bimester.FirstDate
        End If
    End Function


    Public Shared Operator +(Bimester As Bimester, Bimesters As Integer) As Bimester
        Dim Date1 As Date = Bimester.FirstDate
        Date1 = Date1.AddMonths(Bimesters * 2)
        Bimester.YearNum = Date1.Year
        Bimester.mBimester = (Date1.Month + 1) \ 2
        Return Bimester
    End Operator

    Public Shared Operator -(Bimester As Bimester, Bimesters As Integer) As Bimester
        Dim Date1 As Date = Bimester.FirstDate
        ' 1/2021 - 1 gives 1 Jan 2021 - 2 months = 1 Nov 2020, bimester 6 of 2020.
        Date1 = Date1.AddMonths(-Bimesters * 2)
        Bimester.YearNum = Date1.Year
        Bimester.mBimester = (Date1.Month + 1) \ 2
        Return Bimester
    End Operator


    Function Incr() As Integer Implements ITimeUnit.Incr
        Return Incr(1)
    End Function

    ''' <summary>
    ''' Wraps into 1..6 with a year carry: from 5/2020 with Value -7, the index becomes -2, then 4,
    ''' with the year 2019.
    ''' </summary>
    Function Incr(Value As Integer) As Integer Implements ITimeUnit.Incr

        mBimester += Value

        While (mBimester > 6)
            mBimester -= 6
            YearNum += 1
        End While

        While (mBimester < 1)
            mBimester += 6
            YearNum -= 1
        End While

        Return Me.Value
    End Function


    Function Add(Value As Integer) As Bimester
        Dim MyCopy As Bimester = Clone()
        MyCopy.Incr(Value)
        Return MyCopy
    End Function
#End Region

    Default ReadOnly Property From(Bimester As Integer) As Bimester
        Get
            Value = Bimester
            Return Me
        End Get
    End Property


    Default ReadOnly Property From(Date1 As Date) As Bimester
        Get
            YearNum = Date1.Year
            Value = (Date1.Month + 1) \ 2
            Return Me
        End Get
    End Property


    Function Clone() As Bimester

        Return New Bimester(YearNum, Value)

    End Function

    ReadOnly Property IsEmpty() As Boolean
        Get
            Return YearNum = 0
        End Get
    End Property

#Region "Time Structure"

    ReadOnly Property UnitType As TimeUnits Implements ITimeUnit.UnitType
        Get
            Return TimeUnits.Bimester
        End Get
    End Property

    Private mMonths As Months
    ReadOnly Property Months As Months
        Get
            If mMonths Is Nothing Then mMonths = New Months
            mMonths.From(FirstDate, LastDate)
            Return mMonths
        End Get
    End Property


    Private mWeeks As Weeks
    ReadOnly Property Weeks As Weeks
        Get
            If mWeeks Is Nothing Then mWeeks = New Weeks
            mWeeks.From(FirstDate, LastDate)
            Return mWeeks
        End Get
    End Property


    Private mDays As Days
    ReadOnly Property Days As Days
        Get
            If mDays Is Nothing Then mDays = New Days
            mDays.From(FirstDate, LastDate)
            Return mDays
        End Get
    End Property
#End Region

End Class

<Serializable()>
Public Class Bimesters : Inherits List(Of Bimester)

    Sub New()

    End Sub

    ''' <summary>
    ''' Steps by two months from OfDate's month: 1 Jan to 30 Jun adds bimesters 1, 2 and 3, and 1
    ''' Apr to 30 Jun adds bimesters 2 and 3.
    ''' </summary>
    Sub From(OfDate As Date, ToDate As Date)

        Me.Clear()

        Dim iMonthFirst As Integer = OfDate.Month

        Dim iMonthLast As Integer = ToDate.Month

        For i As Integer = iMonthFirst To iMonthLast Step 2
            Me.Add(New Bimester(OfDate.Year, Bimester.[Of](i)))
        Next

    End Sub

End Class

End Namespace
