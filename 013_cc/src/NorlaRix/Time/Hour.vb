' Extends Day with an hour of day from 0 to 23, kept in its own field, so the base date plus that
' hour forms Time. Minutes and seconds are dropped whenever a DateTime comes in. The Time setter
' writes the date through the base's validated Value and then the hour, and most other members go
' through Time. Shadowing turns Value into the hour number and hides the base bound members, while
' the base bounds still govern validation.
Imports System.Globalization
Namespace NorlaRix.Time
  <Serializable()> _
  Public Class Hour
    Inherits Day
    Public Shared DefaultText As String = [To].Language("Stunde", "Ora", "Hour")
    ''' <summary>
    ''' mDay caches the object returned by Day; mHour is the hour that Time adds to the base date.
    ''' </summary>
    Private mDay As Day
    Private mHour As Integer

    Public Sub New()
    End Sub
    Public Sub New(ByVal Time As DateTime)
      ' Goes through Time, so both the date and the hour are taken, and minutes and seconds are
      ' dropped.
      Me.Time = Time
    End Sub
    Public Sub New(ByVal Time As DateTime, ByVal Hour As Integer)
      MyBase.New(Time.Date)
      ' The given hour replaces Time's own hour and throws if it is outside 0..23.
      Me.Value = Hour
    End Sub
    Private Sub New(ByVal Time As DateTime, ByVal MinDate As Date, ByVal MaxDate As Date)
      MyBase.New(Time, MinDate, MaxDate)
    End Sub


    Public Shared ReadOnly Property TimeSeparator() As Char
      Get
        Return CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
      End Get
    End Property

    Public Shadows Property [Date]() As Date
      Get
        Return mDate
      End Get
      Set(ByVal Value As Date)
        ' Replaces the date and keeps mHour; the base setter checks the bounds and strips the
        ' time.
        MyBase.Value = Value.Date
      End Set
    End Property

    Public Shadows Property Day() As Day
      Get
        ' Refreshed from the base date on every read. The setter keeps the caller's object, whose
        ' Value later reads overwrite.
        If mDay Is Nothing Then
          mDay = New Day(mDate)
        Else
          mDay.Value = mDate
        End If
        Return mDay
      End Get
      Set(ByVal Value As Day)
        MyBase.Value = Value.Value
        mDay = Value
      End Set
    End Property
    Public Shadows Property Value() As Integer
      Get
        Return mHour
      End Get
      Set(ByVal Value As Integer)
        ' Validate also rechecks the current base date against the base bounds, so it can reject
        ' an hour within 0..23 when that date lies outside them.
        If Not Validate(Value) Then
          Throw New System.Exception("Value is out of range: (" & Value.ToString & ") 0..23")
        End If
        mHour = Value
      End Set
    End Property
    Public Overloads Function Validate(ByVal Hour As Integer) As Boolean
      Return Hour >= 0 And Hour < 24 And MyBase.Validate(MyBase.Value)
    End Function
    ''' <summary>
    ''' These private shadows hide the base bound members from code typed as Hour and read as
    ''' default values. The bounds themselves stay in the base class.
    ''' </summary>
    Private Shadows Property MinDate() As Date
      Get
        Exit Property
      End Get
      Set(ByVal Value As Date)

      End Set
    End Property
    Private Shadows Property MaxDate() As Date
      Get
        Exit Property
      End Get
      Set(ByVal Value As Date)

      End Set
    End Property
    Private Shadows Property MinDay() As Date
      Get
        Exit Property
      End Get
      Set(ByVal Value As Date)

      End Set
    End Property
    Private Shadows Property MaxDay() As Date
      Get
        Exit Property
      End Get
      Set(ByVal Value As Date)

      End Set
    End Property


    Private Shadows ReadOnly Property FirstDate() As Date
      Get
        Exit Property
      End Get

    End Property
    Private Shadows ReadOnly Property LastDate() As Date
      Get
        Exit Property
      End Get

    End Property
    ''' <summary>
    ''' Shadows Day.Separator with the time separator, so an unqualified Separator in this class
    ''' means the time separator. ToUS therefore names Day.Separator explicitly.
    ''' </summary>
    Public Overloads Shared ReadOnly Property Separator() As Char
      Get
        Return CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
      End Get
    End Property
    Public Overloads Function ToUS() As String
      ' Placeholders are substituted by the culture as in Day.ToUS, and a literal ':00' follows
      ' the hour, e.g. hour 14 gives text ending in 14:00.
      Return Time.ToString("MM/dd/yyyy HH").Replace(cc.NorlaRix.Time.Day.Separator, "/"c) & ":00"
    End Function
    Public Overloads Sub FromUS(ByVal Time As String)
      ' Parsed as en-US; Time discards the minutes and seconds.
      Me.Time = Date.Parse(Time, CultureInfo.GetCultureInfo("en-US").DateTimeFormat)
    End Sub
    Public Shadows Function SetIfHigher(ByVal Time As Date) As Boolean
      ' Compares the full date and hour; a failing test falls through to False.
      If Date.Compare(Time, Me.Time) > 0 Then
        Me.Time = Time
        Return True
      End If
    End Function
    Public Shadows Function SetIfLower(ByVal Time As Date) As Boolean
      If Date.Compare(Time, Me.Time) < 0 Then
        Me.Time = Time
        Return True
      End If
    End Function
    ''' <summary>
    ''' Made private, so callers typed as Hour can pass only a Date.
    ''' </summary>
    Private Shadows Function SetIfHigher(ByVal Day As Day) As Boolean
      Return MyBase.SetIfHigher(Day)
    End Function
    Private Shadows Function SetIfLower(ByVal Day As Day) As Boolean
      Return MyBase.SetIfLower(Day)
    End Function

    Public Shadows Function ToOAField() As String
      If MyBase.Value.Equals(Date.MinValue) Then
        Return String.Empty
      Else
        ' Uses Time, so the fraction carries the hour, e.g. hour 12 adds .5 to the day number. '.'
        ' replaces the culture's decimal mark so that Val can read it back.
        Return Time.ToOADate.ToString.Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
      End If
    End Function
    Public Shadows Sub FromOAField(ByVal Value As String)
      ' Zero, negative or non-numeric text clears both the date and the hour.
      If Val(Value) > 0 Then
        Time = Date.FromOADate(Val(Value))
      Else
        Time = Date.MinValue
      End If
    End Sub

    Public Overloads ReadOnly Property Text() As String
      Get
        If Not mDate.Equals(Date.MinValue) Then
          ' Minutes always print as 00 because only the hour is stored.
          Return mDate.ToShortDateString & " " & mHour.ToString("00") & Separator & "00"
        Else
          Return String.Empty
        End If
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return Me.Text
    End Function

    Public Function Name() As String
      Return cc.Country.Text.Time.Hour(Application.LanguageId)
    End Function

    Function Name(ByVal Language As cc.World.LanguageIds) As String
      Return cc.Country.Text.Time.Hour(Language)
    End Function

    ''' <summary>
    ''' As in Day, a Nothing operand counts as Date.MinValue, and each comparison uses the full
    ''' Time.
    ''' </summary>
    Shared Operator <(ByVal Hour1 As Hour, ByVal Hour2 As Hour) As Boolean
      Return DateTime.Compare(GetHourTime(Hour1), GetHourTime(Hour2)) < 0
    End Operator

    Public Shared Operator >(ByVal Hour1 As Hour, ByVal Hour2 As Hour) As Boolean
      Return DateTime.Compare(GetHourTime(Hour1), GetHourTime(Hour2)) > 0
    End Operator

    Public Shared Operator <=(ByVal Hour1 As Hour, ByVal Hour2 As Hour) As Boolean
      Return DateTime.Compare(GetHourTime(Hour1), GetHourTime(Hour2)) <= 0
    End Operator

    Public Shared Operator >=(ByVal Hour1 As Hour, ByVal Hour2 As Hour) As Boolean
      Return DateTime.Compare(GetHourTime(Hour1), GetHourTime(Hour2)) >= 0
    End Operator

    Public Shared Operator =(ByVal Hour1 As Hour, ByVal Hour2 As Hour) As Boolean
      Return GetHourTime(Hour1).Equals(GetHourTime(Hour2))
    End Operator

    Public Shared Operator <>(ByVal Hour1 As Hour, ByVal Hour2 As Hour) As Boolean
      Return DateTime.Compare(GetHourTime(Hour1), GetHourTime(Hour2)) <> 0
    End Operator
    Private Shared Function GetHourTime(ByVal Hour As Cc.NorlaRix.Time.Hour) As Date
      If Hour IsNot Nothing Then
        Return Hour.Time
      End If
    End Function

    Public Shared Operator +(ByVal Hour As Hour, ByVal Hours As Integer) As Hour
      ' Adding hours crosses midnight, e.g. hour 23 plus 2 gives hour 1 of the next date. The
      ' result has no bounds.
      Return New Hour(Hour.Time.AddHours(Hours))
    End Operator

    Public Shared Operator -(ByVal Hour As Hour, ByVal Hours As Integer) As Hour
      Return New Hour(Hour.Time.AddHours(-Hours))
    End Operator

    Public Overloads Shared Function [Of](ByVal Time As DateTime) As Hour
      Return New Hour(Time)
    End Function
    Public Overloads Shared Function TextOf(ByVal Time As Date) As String
      ' Uses the Date's own hour and drops its minutes.
      Return Time.ToShortDateString & " " & Time.Hour.ToString("00") & Separator & "00"
    End Function
    Public Overloads Function Incr() As Hour
      Return Incr(1)
    End Function
    Public Overloads Function Incr(Value As Integer) As Hour
      ' The Date argument binds to the inherited Validate(Date), so the step is checked against
      ' the base bounds by date only. An out-of-range step returns Nothing and leaves the value
      ' unchanged.
      If Validate(Me.Time.AddHours(Value)) Then
        Me.Time = Me.Time.AddHours(Value)
        Return Me
      End If
    End Function
    Public Overloads Function Add(ByVal Value As Integer) As Hour
      ' The clone has no bounds, so Validate does not reject its step.
      Dim Hour As Hour = Clone()
      Hour.Incr(Value)
      Return Hour
    End Function

    Default Shadows ReadOnly Property From(ByVal Time As Date) As Hour
      Get
        ' Changes this instance and returns it, like Day.From.
        Me.Time = Time
        Return Me
      End Get
    End Property

    Public Overloads Function Clone() As Hour
      Return New Hour(Me.Time)
    End Function

    Public Overloads Property Time() As Date
      Get
        ' The base date at midnight plus mHour hours.
        Return MyBase.Value.AddHours(Value)
      End Get
      Set(ByVal Value As Date)
        ' The date is written first through the base's validated setter, then the hour, whose
        ' validation rechecks that new date.
        MyBase.Value = Value.Date
        Me.Value = Value.Hour
      End Set
    End Property

    Public Shadows ReadOnly Property IsEmpty() As Boolean
      Get
        ' Empty only when the base date is Date.MinValue and the hour is 0.
        Return mHour = 0 And MyBase.IsEmpty
      End Get
    End Property

    Public Shadows ReadOnly Property TimeUnit() As TimeUnits
      Get
        ' This class does not shadow UnitType, so through ITimeUnit.UnitType an Hour still reports
        ' TimeUnits.Day; this separately named property reports Hour.
        Return TimeUnits.Hour
      End Get
    End Property
  End Class

End Namespace
