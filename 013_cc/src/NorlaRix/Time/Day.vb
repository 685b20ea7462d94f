' Represents one calendar date with its time removed, plus optional inclusive lower and upper
' bounds; Date.MinValue means both "empty day" and "no bound". Most writers, such as SetIfHigher,
' FromUS, FromOAField, Incr and the default From property, go through the validated Value setter.
' The Year setter and the interface Incr members write mDate directly. Derived units such as year,
' semester, quarter, month and week are cached objects that are refreshed on every read, so
' callers share those instances. Days is a list of Day that is filled with a consecutive inclusive
' range and sorted with Day's comparison operators.
Imports System.Globalization

Namespace NorlaRix.Time

  <Serializable()> _
  Public Class Day
    Implements ITimeUnit
    Public Shared DefaultText As String = [To].Language("Datum", "Data", "Date")
    ''' <summary>
    ''' Holds the date with no time part. Friend so that Hour can read the base date directly.
    ''' </summary>
    Friend mDate As Date
    ''' <summary>
    ''' Inclusive bounds checked by Validate. The default Date.MinValue leaves that side open, and
    ''' the setters strip the time so the bounds compare as whole dates.
    ''' </summary>
    Private mMin As Date
    Private mMax As Date

    ''' <summary>
    ''' Cached objects returned by the properties below. Each read overwrites their state, so a
    ''' caller holding one sees it change on the next read through this Day.
    ''' </summary>
    Private mMinDay As Day
    Private mMaxDay As Day
    Private mYear As TimeYear
    Private mSemester As Semester
    Private mQuarter As Quarter
    Private mBimester As Bimester
    Private mMonth As Month
    Private mWeek As Week


    Public Sub New()
    End Sub

    ''' <summary>
    ''' The time of day is dropped, so two Days built from different times on one date compare
    ''' equal.
    ''' </summary>
    Public Sub New(ByVal [Date] As Date)
      mDate = [Date].Date
    End Sub
    ''' <summary>
    ''' The bounds are set after the date and are not checked against it. Only later writes through
    ''' Value are validated.
    ''' </summary>
    Public Sub New(ByVal [Date] As Date, ByVal MinDate As Date, ByVal MaxDate As Date)
      mDate = [Date].Date
      Me.MinDate = MinDate
      Me.MaxDate = MaxDate
    End Sub

    Private Property ITimeUnit_Value As Integer
      Get
        ' For an empty day the getter ends without a Return and yields Integer's default 0;
        ' otherwise it gives 1..366.
        If Not mDate.Equals(Date.MinValue) Then
          Return mDate.DayOfYear
        End If
      End Get
      Set(ByVal Value As Integer)

      End Set
    End Property

    Property Value() As Date
      Get
        Return mDate
      End Get
      Set(ByVal Value As Date)
        ' A date outside MinDate..MaxDate throws and leaves mDate unchanged. The message prints an
        ' open bound as Date.MinValue.
        If Not Validate(Value.Date) Then
          Dim Message As String = "Value is out of range: (" & Value.ToString & ") "
          If mMin.Equals(Date.MinValue) Then
            Message &= Date.MinValue.ToShortDateString
          Else
            Message &= mMin.ToShortDateString
          End If
          Message &= ".."
          If mMax.Equals(Date.MinValue) Then
            Message &= Date.MinValue.ToShortDateString
          Else
            Message &= mMax.ToShortDateString
          End If
          Throw New System.Exception(Message)
        End If
        mDate = Value.Date
      End Set
    End Property
    Public Shared ReadOnly Property Separator() As Char
      Get
        ' ToUS uses this culture separator to undo the substitution that the '/' placeholder
        ' undergoes in a custom date format.
        Return CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
      End Get
    End Property
    Public Function Validate(ByVal [Date] As Date) As Boolean
      ' A bound equal to Date.MinValue is skipped, so a Day without bounds accepts any date. Both
      ' ends are inclusive: a date equal to MinDate gives Compare 0 and passes.
      If Not mMin.Equals(Date.MinValue) AndAlso Date.Compare([Date], mMin) < 0 Then
        Return False
      End If
      If Not mMax.Equals(Date.MinValue) AndAlso Date.Compare([Date], mMax) > 0 Then
        Return False
      End If
      Return True
    End Function

    Property MinDate() As Date
      Get
        Return mMin
      End Get
      Set(ByVal Value As Date)
        mMin = Value.Date
      End Set
    End Property
    Property MaxDate() As Date
      Get
        Return mMax
      End Get
      Set(ByVal Value As Date)
        mMax = Value.Date
      End Set
    End Property

    Property MinDay() As Day
      Get
        ' Refreshed from mMin on every read, so it follows later MinDate changes. A Day created
        ' here has no bounds of its own, so setting its Value cannot throw.
        If mMinDay Is Nothing Then
          mMinDay = New Day(mMin)
        End If
        mMinDay.Value = mMin
        Return mMinDay
      End Get
      Set(ByVal Value As Day)
        ' Stores the caller's object itself; the next MinDay read overwrites its Value with mMin.
        mMinDay = Value
      End Set
    End Property
    Property MaxDay() As Day
      Get
        If mMaxDay Is Nothing Then
          mMaxDay = New Day(mMax)
        End If
        mMaxDay.Value = MaxDate
        Return mMaxDay
      End Get
      Set(ByVal Value As Day)
        mMaxDay = Value
      End Set
    End Property


    Public Function ToUS() As String
      ' The '/' in a custom format is replaced by the culture's date separator, so Replace turns
      ' it back. For example, a culture using '.' first yields MM.dd.yyyy text, which becomes
      ' MM/dd/yyyy.
      Return Value.ToString("MM/dd/yyyy").Replace(Separator, "/"c)
    End Function
    Public Sub FromUS(ByVal [Date] As String)
      ' Parsed with en-US rules, so the month comes first whatever the current culture is. The
      ' result goes through Value, so it is range-checked and loses its time.
      Value = Date.Parse([Date], CultureInfo.GetCultureInfo("en-US").DateTimeFormat)
    End Sub

    Public Function SetIfHigher(ByVal [Date] As Date) As Boolean
      ' Only a strictly later date is stored, returning True. Otherwise, including an equal date,
      ' the function ends without a Return and yields False.
      If Date.Compare([Date], Value) > 0 Then
        Value = [Date]
        Return True
      End If
    End Function
    Public Function SetIfHigher(ByVal Day As Day) As Boolean
      Return SetIfHigher(Day.Value)
    End Function

    Public Function SetIfLower(ByVal [Date] As Date) As Boolean
      ' Mirror of SetIfHigher: only a strictly earlier date is stored; otherwise the result is
      ' False by default.
      If Date.Compare([Date], Value) < 0 Then
        Value = [Date]
        Return True
      End If
    End Function
    Public Function SetIfLower(ByVal Day As Day) As Boolean
      Return SetIfLower(Day.Value)
    End Function
    Public Function ToOAField() As String
      ' Written as an OLE Automation day number with '.' as the decimal mark whatever the culture,
      ' so that Val in FromOAField, which reads only '.', can parse it back. An empty day gives an
      ' empty string.
      If Value.Equals(Date.MinValue) Then
        Return String.Empty
      Else
        Return Value.ToOADate.ToString.Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
      End If
    End Function
    Public Sub FromOAField(ByVal Value As String)
      ' Val returns 0 for empty or non-numeric text, so that text, zero and negative numbers all
      ' clear the day to Date.MinValue.
      If Val(Value) > 0 Then
        Me.Value = Date.FromOADate(Val(Value))
      Else
        Me.Value = Date.MinValue
      End If
    End Sub
    Public Shared Function ToYYYYMMDD(ByVal [Date] As Date) As String
      Return [Date].ToString("yyyyMMdd")
    End Function
    Public Shared Function FromYYYYMMDD(ByVal Value As String) As Date
      ' Needs exactly eight characters and a positive leading number; anything else gives
      ' Date.MinValue. A non-digit substring makes the Integer conversion throw, and an impossible
      ' month or day makes the Date constructor throw.
      If Val(Value) > 0 AndAlso Value.Length = 8 Then
        Dim Year As Integer = Value.Substring(0, 4)
        Dim Month As Integer = Value.Substring(4, 2)
        Dim Day As Integer = Value.Substring(6, 2)
        Return New Date(Year, Month, Day)
      Else
        Return Date.MinValue
      End If
    End Function
    Public Shared Function ToYYMMDD(ByVal [Date] As Date) As String
      Return [Date].ToString("yyMMdd")
    End Function
    Public Shared Function FromYYMMDD(ByVal Value As String) As Date
      If Val(Value) > 0 AndAlso Value.Length = 6 Then
        Dim Year As Integer = Value.Substring(0, 2)
        Dim Month As Integer = Value.Substring(2, 2)
        Dim Day As Integer = Value.Substring(4, 2)
        ' Two-digit years above 70 go into the 1900s and 00 through 70 into the 2000s, e.g. 85
        ' gives 1985 and 70 gives 2070.
        If Year > 70 Then
          Year += 1900
        Else
          Year += 2000
        End If
        Return New Date(Year, Month, Day)
      Else
        Return Date.MinValue
      End If
    End Function


    Property Year() As TimeYear
      Get
        If mYear Is Nothing Then
          mYear = New TimeYear
        End If
        ' Refreshed on every read. The unit properties below all receive this same TimeYear
        ' instance as their Year.
        mYear.Value = mDate.Year
        Return mYear
      End Get
      Set(ByVal Value As TimeYear)
        ' A leap day moved to another year becomes that year's last day of February, because
        ' DaysInMonth gives 28 or 29. This writes mDate directly, so MinDate and MaxDate are not
        ' checked.
        If mDate.Month = 2 And mDate.Day = 29 Then
          mDate = New Date(Value.Value, 2, Date.DaysInMonth(Value.Value, 2))
        Else
          mDate = New Date(Value.Value, mDate.Month, mDate.Day)
        End If
        ' Keeps the caller's object; the next Year read overwrites its Value.
        mYear = Value
      End Set
    End Property

    ReadOnly Property Semester() As Semester
      Get
        If mSemester Is Nothing Then
          mSemester = New Semester
        End If
        ' Each unit gets the shared Year object and its number within the year, which is computed
        ' from mDate by its own type.
        mSemester.Year = Year
        mSemester.Value = Time.Semester.SemesterOf(mDate).Value
        Return mSemester
      End Get
    End Property
    ReadOnly Property Quarter() As Quarter
      Get
        If mQuarter Is Nothing Then
          mQuarter = New Quarter
        End If
        mQuarter.Year = Year
        mQuarter.Value = Time.Quarter.QuarterOf(mDate).Value
        Return mQuarter
      End Get
    End Property
    ReadOnly Property Bimester() As Bimester
      Get
        If mBimester Is Nothing Then
          mBimester = New Bimester
        End If
        mBimester.Year = Year
        mBimester.Value = Time.Bimester.BimesterOf(mDate).Value
        Return mBimester
      End Get
    End Property

    ReadOnly Property Month() As Month
      Get
        If mMonth Is Nothing Then
          mMonth = New Month
        End If
        mMonth.Year = Year
        mMonth.Value = mDate.Month
        Return mMonth
      End Get
    End Property

    ReadOnly Property Week() As Week
      Get
        If mWeek Is Nothing Then
          mWeek = New Week
        End If
        mWeek.Year = Year
        mWeek.Value = Time.Week.Of(mDate)
        Return mWeek
      End Get
    End Property
    Private ReadOnly Property ITimeUnit_FirstDay() As Day
      Get
        ' The interface's first and last day are this Day's bounds, not the day itself. Without
        ' bounds, both come back as empty Days.
        Return MinDay
      End Get
    End Property
    Private ReadOnly Property ITimeUnit_LastDay() As Day
      Get
        Return MaxDay
      End Get
    End Property

    Public ReadOnly Property FirstDate() As Date
      Get
        Return MinDate
      End Get
    End Property

    Public ReadOnly Property LastDate() As Date
      Get
        Return MaxDate
      End Get
    End Property
    Public ReadOnly Property IsFirstDayOfYear() As Boolean
      Get
        If Value.Month = 1 Then
          Return Value.Day = 1
        End If
        Return False
      End Get
    End Property
    Public ReadOnly Property IsLastDayOfYear() As Boolean
      Get
        If Value.Month = 12 Then
          Return Value.Day = 31
        End If
        Return False
      End Get
    End Property
    Public ReadOnly Property DateSpan() As DateSpan
      Get
        ' Spans the bounds, not the single day.
        Return New DateSpan(FirstDate, LastDate)
      End Get
    End Property


    Public ReadOnly Property Text() As String
      Get
        ' An empty day gives empty text instead of the short-date form of Date.MinValue.
        If Not mDate.Equals(Date.MinValue) Then
          Return mDate.ToShortDateString
        Else
          Return String.Empty
        End If
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return Me.Text
    End Function

    Public Function DayName() As String
      Return DayName(Value.DayOfWeek)
    End Function

    Public Shared Function DayName(ByVal Day As DayOfWeek) As String

      Try
        ' GetDayName throws for a value outside the DayOfWeek range; the enum's ToString then
        ' returns the number instead.
        Return CultureInfo.CurrentCulture.DateTimeFormat.GetDayName(Day)
      Catch ex As Exception
        Return Day.ToString
      End Try
    End Function

    Public Shared Function DayName(ByVal Day As DayOfWeek, ByVal Language As World.LanguageIds) As String

      Try
        Select Case Language
          Case World.LanguageIds.German
            Return CultureInfo.GetCultureInfo("de-DE").DateTimeFormat.GetDayName(Day)
          Case World.LanguageIds.Italian
            Return CultureInfo.GetCultureInfo("it-IT").DateTimeFormat.GetDayName(Day)
          Case World.LanguageIds.English
            Return CultureInfo.GetCultureInfo("en-US").DateTimeFormat.GetDayName(Day)
          ' Any other language falls back to German names.
          Case Else
            Return CultureInfo.GetCultureInfo("de-DE").DateTimeFormat.GetDayName(Day)
        End Select
      Catch ex As Exception
        Return Day.ToString
      End Try
    End Function

    Public Function Name() As String
      Return cc.Country.Text.Time.Day(Application.LanguageId)
    End Function

    Public Function Name(ByVal Language As cc.World.LanguageIds) As String
      Return cc.Country.Text.Time.Day(Language)
    End Function

    ''' <summary>
    ''' Every operator reads through GetDayValue, so Nothing counts as Date.MinValue: it equals an
    ''' empty Day, sorts before any set Day, and causes no exception.
    ''' </summary>
    Public Shared Operator <(ByVal Day1 As Day, ByVal Day2 As Day) As Boolean
      Return DateTime.Compare(GetDayValue(Day1), GetDayValue(Day2)) < 0
    End Operator

    Public Shared Operator >(ByVal Day1 As Day, ByVal Day2 As Day) As Boolean
      Return DateTime.Compare(GetDayValue(Day1), GetDayValue(Day2)) > 0
    End Operator

    Public Shared Operator <=(ByVal Day1 As Day, ByVal Day2 As Day) As Boolean
      Return DateTime.Compare(GetDayValue(Day1), GetDayValue(Day2)) <= 0
    End Operator

    Public Shared Operator >=(ByVal Day1 As Day, ByVal Day2 As Day) As Boolean
      Return DateTime.Compare(GetDayValue(Day1), GetDayValue(Day2)) >= 0
    End Operator

    Public Shared Operator =(ByVal Day1 As Day, ByVal Day2 As Day) As Boolean
      Return GetDayValue(Day1).Equals(GetDayValue(Day2))
    End Operator

    Public Shared Operator <>(ByVal Day1 As Day, ByVal Day2 As Day) As Boolean
      Return DateTime.Compare(GetDayValue(Day1), GetDayValue(Day2)) <> 0
    End Operator

    Private Shared Function GetDayValue(ByVal Day As Cc.NorlaRix.Time.Day) As Date
      ' For Nothing the function ends without a Return and yields Date's default, Date.MinValue.
      If Day IsNot Nothing Then
        Return Day.Value
      End If
    End Function
    Public Shared Operator +(ByVal Day As Day, ByVal Days As Integer) As Day
      ' Returns a new Day without bounds and leaves the operand unchanged. A Nothing operand
      ' throws because Value is read from it.
      Return New Day(Day.Value.AddDays(Days))
    End Operator

    Public Shared Operator -(ByVal Day As Day, ByVal Days As Integer) As Day
      Return New Day(Day.Value.AddDays(-Days))
    End Operator


    Public Shared Function [Of](ByVal [Date] As Date) As Day
      Return New Day([Date])
    End Function
    Public Shared Function TextOf(ByVal [Date] As Date) As String
      Return [Date].ToShortDateString
    End Function
    Public Shared Function TextOf(ByVal Day As Day) As String
      Return TextOf(Day.Value)
    End Function
    Public Shared Function TextOf(ByVal Day As DayOfWeek) As String
      Return TextOf(Day, Application.LanguageId)
    End Function
    Public Shared Function TextOf(ByVal Day As DayOfWeek, ByVal Language As World.LanguageIds) As String
      ' These names are hard-coded for German and Italian only. English and any other language
      ' fall through to the enum name, e.g. Monday.
      Select Case Language
        Case World.LanguageIds.German
          Select Case Day
            Case DayOfWeek.Monday
              Return "Montag"
            Case DayOfWeek.Tuesday
              Return "Dienstag"
            Case DayOfWeek.Wednesday
              Return "Mittwoch"
            Case DayOfWeek.Thursday
              Return "Donnerstag"
            Case DayOfWeek.Friday
              Return "Freitag"
            Case DayOfWeek.Saturday
              Return "Samstag"
            Case DayOfWeek.Sunday
              Return "Sonntag"
          End Select
        Case World.LanguageIds.Italian
          Select Case Day
            Case DayOfWeek.Monday
              Return "Lunedì"
            Case DayOfWeek.Tuesday
              Return "Martedì"
            Case DayOfWeek.Wednesday
              Return "Mercoledì"
            Case DayOfWeek.Thursday
              Return "Giovedì"
            Case DayOfWeek.Friday
              Return "Venerdì"
            Case DayOfWeek.Saturday
              Return "Sabato"
            Case DayOfWeek.Sunday
              Return "Domenica"
          End Select
      End Select
      Return Day.ToString
    End Function

    Private Function ITimeUnit_Incr() As Integer Implements ITimeUnit.Incr
      ' The interface increments skip an empty day and write mDate directly, so, unlike the public
      ' Incr, they ignore MinDate and MaxDate. Both return Integer's default 0.
      If Not mDate.Equals(Date.MinValue) Then
        mDate = mDate.AddDays(1)
      End If
    End Function
    Private Function ITimeUnit_Incr(ByVal Value As Integer) As Integer Implements ITimeUnit.Incr
      If Not mDate.Equals(Date.MinValue) Then
        mDate = mDate.AddDays(Value)
      End If
    End Function
    Public Function Incr() As Day
      Return Incr(1)
    End Function
    Public Function Incr(Value As Integer) As Day
      ' The target is checked before writing, so an out-of-range step leaves the date unchanged
      ' and returns Nothing instead of throwing. On success the function returns this instance for
      ' chaining.
      If Validate(Me.Value.AddDays(Value)) Then
        Me.Value = Me.Value.AddDays(Value)
        Return Me
      End If
    End Function

    Public Function Add(ByVal Value As Integer) As Day
      ' The clone carries the date only, with no bounds, so its step is not rejected by Validate
      ' and this Day stays unchanged.
      Dim Day As Day = Clone()
      Day.Incr(Value)
      Return Day
    End Function

    Default ReadOnly Property From(ByVal [Date] As Date) As Day
      Get
        ' Although this default property is read-only, it assigns through the validated Value and
        ' returns this instance, so day(d) changes the Day it is called on.
        Value = [Date]
        Return Me
      End Get
    End Property

    Public Function Clone() As Day
      ' Copies the date only; bounds and cached units are not carried over.
      Return New Day(Me.Value)
    End Function

    Public ReadOnly Property IsEmpty() As Boolean
      Get
        Return Me.mDate.Equals(Date.MinValue)
      End Get
    End Property

    Public ReadOnly Property UnitType() As TimeUnits Implements ITimeUnit.UnitType
      Get
        Return TimeUnits.Day
      End Get
    End Property
  End Class

  <Serializable()> _
  Public Class Days
    Inherits System.Collections.Generic.List(Of Cc.NorlaRix.Time.Day)

    Public Sub New()


    End Sub
    Public Sub From(ByVal OfDate As Date, ByVal ToDate As Date)

      ' Replaces any existing content. Both ends are inclusive, so dates three days apart give
      ' four entries, and a start after the end leaves the list empty. The loop test uses OfDate's
      ' time, but each Day drops it.
      Clear()
      Dim CurrentDate As Date = OfDate
      Do While Date.Compare(CurrentDate, ToDate) <= 0
        Add(New Day(CurrentDate))
        CurrentDate = CurrentDate.AddDays(1)
      Loop

    End Sub

    Public Sub SortAscending()
      ' Uses the Day operators, so Nothing entries sort together with empty Days, before all set
      ' ones.
      Sort(New Comparer)
    End Sub


    Private Class Comparer
      Inherits System.Collections.Generic.Comparer(Of Day)

      Public Overloads Overrides Function Compare(ByVal x As Day, ByVal y As Day) As Integer
        If x > y Then
          Return 1
        ElseIf x < y Then
          Return -1
        Else
          Return 0
        End If
      End Function
    End Class
  End Class

End Namespace
