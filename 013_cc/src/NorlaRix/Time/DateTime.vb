Option Compare Text

Namespace NorlaRix.Time
''' <summary>
'''  List of dates
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class Dates : Inherits Generic.List(Of DateTime)

    Private mLastDate As DateTime = DateTime.MinValue

    ''' <summary>
    '''    Erstes Datum der Liste
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property FirstDate() As DateTime
        Get
            ' Each access scans the whole list again, so read GetDateSpan once when both ends are
            ' needed.
            Return GetDateSpan.FirstDate
        End Get
    End Property

    ''' <summary>
    '''    Letztes Datum der Liste
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property LastDate() As DateTime
        Get
            Return GetDateSpan.LastDate
        End Get
    End Property

    ''' <summary>
    '''    Von- Bis Datum der Liste
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDateSpan() As DateSpan
        Dim DS As New DateSpan

        For Each Date1 As DateTime In Me
            ' A FirstDate with zero ticks counts as not yet set, so the first element always takes
            ' it. An empty list returns the DateSpan as created.
            If DS.FirstDate.Ticks = 0 OrElse Date.Compare(DS.FirstDate, Date1) > 0 Then
                DS.FirstDate = Date1
            End If
            If Date.Compare(DS.LastDate, Date1) < 0 Then
                DS.LastDate = Date1
            End If
        Next

        Return DS
    End Function

    ''' <summary>
    ''' Returns true when Date is in Interval (start and end formats as date)
    ''' </summary>
    ''' <param name="Date">The date to test</param>
    ''' <param name="StartDate">First date of the interval</param>
    ''' <param name="EndDate">Last date of the interval</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsBetween(ByVal [Date] As DateTime, ByVal StartDate As DateTime, ByVal EndDate As DateTime) As Boolean
        ' Both bounds are inclusive and are compared with the time of day. With EndDate at
        ' midnight, a later time on that same day counts as outside.
        Return (Date.Compare([Date], StartDate) >= 0) And (Date.Compare([Date], EndDate) <= 0)
    End Function

    ''' <summary>
    ''' Returns only the date part of a datetime value
    ''' </summary>
    ''' <param name="Date"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [DateOnlyNIX]([Date] As DateTime) As DateTime
        Return [Date].Date
    End Function

    ''' <summary>
    ''' Returns a string in date format
    ''' </summary>
    ''' <param name="Datum"></param>
    ''' <param name="IntegerForm">Uses the short date string instead of format "d"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [DateFormat](ByVal Datum As Date, Optional ByVal IntegerForm As Boolean = False) As String
        If IntegerForm = False Then
            Return Format(Datum, "d")
        Else
            Return Datum.ToShortDateString
        End If
    End Function

    ''' <summary>
    ''' Replaces the dateseparator by the value of DateSeparator property
    ''' </summary>
    ''' <param name="DateString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [ReplaceDateSeparator](ByVal [DateString] As String) As String
        ReplaceDateSeparator = String.Empty
        ' Every character that is not a digit, a letter, a space or a colon is replaced one for
        ' one by the current culture's date separator. "16.02.98" becomes "16/02/98" where that
        ' separator is "/". An empty string gives an empty string.
        For Index As Integer = 0 To DateString.Length - 1
            Dim Char1 As String = DateString.Substring(Index, 1)
            Select Case Char1.ToUpper
                Case "0" To "9", "A" To "Z", " ", ":"
                    ReplaceDateSeparator &= Char1
                Case Else
                    ReplaceDateSeparator &= DateSeparator
            End Select
        Next
    End Function

    ''' <summary>
    ''' Returns a string in date format
    ''' </summary>
    ''' <param name="Datum">Date as string</param>
    ''' <param name="IntegerForm">Uses the short date string instead of format "d"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [DateFormat](ByVal Datum As String, Optional ByVal IntegerForm As Boolean = False) As String
        Return DateFormat(CDate(Datum), IntegerForm)
    End Function

    ''' <summary>
    ''' Completes the date string "160298" into "16/02/1998"
    ''' </summary>
    ''' <param name="Datum">Datum as string</param>
    ''' <param name="MinDate">Minimum date</param>
    ''' <param name="MaxDate">Maximum date</param>
    ''' <param name="Mistake">There is a mistake in the date string</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [ErgänzeDatum](ByVal Datum As String, ByVal MinDate As Date, ByVal MaxDate As Date, ByRef Mistake As Boolean) As String
        Dim SDate As String = String.Empty

        'Replace commas
        Datum = Datum.Replace(",", "/")

        ' Short input is read as day first, then month, and the current month and year fill in
        ' what is missing. "5" gives 05/current month/current year, "163" gives 16/03, "1602"
        ' gives 16/02, and five to seven characters such as "160298" give 16/02/98. The built
        ' string always uses "/" and is then read by IsDate and CDate under the current culture.
        Select Case Datum.Length
            ' Empty input leaves SDate empty, IsDate rejects it and the result is "".
            Case 0
                'Nothing to do
            Case 1, 2
                SDate = Datum.PadLeft(2, "0"c) & "/" & Now.Month.ToString.PadLeft(2, "0"c) & "/" & Now.Year.ToString.PadLeft(4, "0"c)
            Case 3
                SDate = Datum.Substring(0, 2) & "/" & Datum.Substring(2).PadLeft(2, "0"c) & "/" & Now.Year.ToString.PadLeft(4, "0"c)
            Case 4 'TT/MM
                SDate = Datum.Substring(0, 2) & "/" & Datum.Substring(2) & "/" & Now.Year.ToString.PadLeft(4, "0"c)
            ' Text the culture already parses, e.g. "16/02/1998", is kept as is. Otherwise
            ' "16021998" is split into day, month and the rest, giving "16/02/1998".
            Case Is >= 8
                If IsDate(Datum) Then
                    SDate = Datum
                Else
                    SDate = Datum.Substring(0, 2) & "/" & Datum.Substring(2, 2) & "/" & Datum.Substring(4)
                End If
            Case Else
                SDate = Datum.Substring(0, 2) & "/" & Datum.Substring(2, 2) & "/" & Datum.Substring(4)
        End Select

        If IsDate(SDate) Then
            Dim DDate As Date = CDate(SDate)

            ' A parsed value equal to DateTime.MinValue also yields "" and leaves Mistake
            ' untouched.
            If DDate.Equals(DateTime.MinValue) Then
                ErgänzeDatum = ""
            Else

                ErgänzeDatum = DateFormat(DDate)

                'Prüfe ob Datum innerhalb des Geschäftsjahres liegt
                Mistake = ((Date.Compare(DDate, MinDate) < 0) Or (Date.Compare(DDate, MaxDate) > 0 And Not MaxDate.Equals(Date.MinValue)))
            End If
        Else
            ErgänzeDatum = ""
        End If
    End Function

    ''' <summary>
    ''' Returns date from yyyymmdd format
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FromYYYYMMDD(ByVal [Value] As String) As DateTime
        ' Input shorter than eight characters returns DateTime.MinValue. Month or day fields that
        ' Val reads as 0 make the constructor throw.
        If Value > "" AndAlso Value.Length >= 8 Then
            Dim JJJJ As String = Value.Substring(0, 4)
            Dim MM As String = Value.Substring(4, 2)
            Dim DD As String = Value.Substring(6, 2)
            Return New DateTime(Val(JJJJ), Val(MM), Val(DD))
        End If
    End Function

    ''' <summary>
    ''' Returns date in yyyymmdd format
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToYYYYMMDD(ByVal [Value] As DateTime) As String
        Return Value.Year.ToString("0000") & Value.Month.ToString("00") & Value.Day.ToString("00")
    End Function

    ''' <summary>
    ''' Returns date from yymmdd format
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FromYYMMDD(ByVal [Value] As String) As DateTime
        ' Input shorter than six characters skips the block and returns DateTime.MinValue, the
        ' default of the return type. Non-digit fields read as 0 through Val, and a month or day
        ' of 0 makes the DateTime constructor throw.
        If Value > "" AndAlso Value.Length >= 6 Then
            Dim JJ As String = Value.Substring(0, 2)
            Dim MM As String = Value.Substring(2, 2)
            Dim DD As String = Value.Substring(4, 2)
            Dim JJJJ As Integer = Val(JJ)

            ' Two-digit years 00 to 49 map to 2000-2049 and 50 to 99 map to 1950-1999, e.g.
            ' "490101" is 01/01/2049 and "500101" is 01/01/1950.
            If JJJJ < 50 Then
                JJJJ += 2000
            Else
                JJJJ += 1900
            End If

            Return New DateTime(JJJJ, Val(MM), Val(DD))
        End If
    End Function

    ''' <summary>
    ''' Returns date in yymmdd format
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToYYMMDD(ByVal [Value] As DateTime) As String
        ' For a four-digit year, Year.ToString("00") gives all four digits and the last two are
        ' kept, so 1998 gives "98". A year below 1000 yields fewer than four characters, and
        ' Substring(2, 2) throws.
        Return Value.Year.ToString("00").Substring(2, 2) & Value.Month.ToString("00") & Value.Day.ToString("00")
    End Function

    ''' <summary>
    ''' Returns the date separator used by the application
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DateSeparator() As Char
        Get
            DateSeparator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        End Get
    End Property

    ''' <summary>
    ''' Returns the time separator used by the application
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property TimeSeparator() As Char
        Get
            TimeSeparator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
        End Get
    End Property

    ''' <summary>
    ''' Reverts a date string "YYYY/MM/DD" in "DD/MM/YYYY"
    ''' </summary>
    ''' <param name="DateStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InvertStrDate(ByVal DateStr As String) As String
        ' Fixed positions: expects "YYYY?MM?DD", and the separator character at index 4 is reused.
        ' "1998/02/16" gives "16/02/1998". Strings shorter than nine characters throw.
        Return DateStr.Substring(8) & DateStr.Substring(4, 1) & _
              DateStr.Substring(5, 3) & DateStr.Substring(0, 4)
    End Function

    ''' <summary>
    ''' Reverts a date string "YY/MM/DD" in "DD/MM/YY"
    ''' </summary>
    ''' <param name="DateStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InvertStrDateY2(ByVal DateStr As String) As String

        ' Fixed positions with the separator taken from index 2: "98/02/16" gives "16/02/98".
        Return DateStr.Substring(6) & DateStr.Substring(2, 1) & _
               DateStr.Substring(3, 3) & DateStr.Substring(0, 2)
    End Function

    ''' <summary>
    ''' Returns the first day of the month of the date
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FirstInMonth(ByVal [Date] As DateTime) As DateTime
        Return New DateTime([Date].Year, [Date].Month, 1)
    End Function

    ''' <summary>
    ''' Returns the last day of the month of the date
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LastInMonth(ByVal [Date] As DateTime) As DateTime
        ' Any day of 02/2024 gives 29/02/2024. The time of day is dropped, as in FirstInMonth.
        Return New DateTime([Date].Year, [Date].Month, DateTime.DaysInMonth([Date].Year, [Date].Month))
    End Function

    ''' <summary>
    '''   Returns 01/01/year
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FirstInYear(ByVal Year As Integer) As DateTime
        ' Day and month are both 01, so the day-month order of the current culture does not change
        ' the result.
        Return DateValue("01/01/" & Year)
    End Function

    ''' <summary>
    '''   Returns 31/12/year
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LastInYear(ByVal Year As Integer) As DateTime
        ' 01/01 plus 11 months is 01/12, and plus 30 days is 31/12, so the result is the last day
        ' of any year.
        Return DateValue("01/01/" & Year).AddMonths(11).AddDays(30)
    End Function

    ''' <summary>
    '''     Returns differences in days (OnlyDate)
    ''' </summary>
    ''' <param name="Date1">Date1</param>
    ''' <param name="Date2">Date2</param>
    ''' <returns>Differences in days or -1 for out of range</returns>
    ''' <remarks></remarks>
    Public Shared Function Days(ByVal Date1 As DateTime, ByVal Date2 As DateTime) As Integer
        ' DateTime.MinValue in either argument is treated as unset and gives -1.
        If Date1.Equals(DateTime.MinValue) Or Date2.Equals(DateTime.MinValue) Then
            Return -1
        Else
            ' Converting ticks to a TimeSpan and taking Days counts whole days since 01/01/0001,
            ' so the time of day drops out. 01/01 23:00 and 02/01 01:00 are 1 day apart, although
            ' only two hours separate them. The result is never negative.
            Dim Value1 As New TimeSpan(Date1.Ticks)
            Dim Value2 As New TimeSpan(Date2.Ticks)

            If Value1 > Value2 Then
                Return Value1.Days - Value2.Days
            Else
                Return Value2.Days - Value1.Days
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the higher of two dates
    ''' </summary>
    ''' <param name="Date1"></param>
    ''' <param name="Date2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Higher([Date1] As DateTime, [Date2] As DateTime) As DateTime
        If Date.Compare([Date1], [Date2]) > 0 Then
            Return [Date1]
        Else
            Return [Date2]
        End If
    End Function

    ''' <summary>
    ''' Returns the lower of two dates
    ''' </summary>
    ''' <param name="Date1"></param>
    ''' <param name="Date2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Lower([Date1] As DateTime, [Date2] As DateTime) As DateTime
        If Date.Compare([Date1], [Date2]) > 0 Then
            Return [Date2]
        Else
            Return [Date1]
        End If
    End Function

    ''' <summary>
    ''' Returns the date of the first four day week Monday 
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FirstFourDayWeekMonday(Year As Integer) As DateTime
        Dim Date1 As New DateTime(Year, 1, 1)
        Select Case Date1.DayOfWeek
            Case DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday
                ' The week holding 1 January has four or more days in the year, so it is week 1:
                ' DayOfWeek counts Sunday as 0, so Tuesday (2) steps back one day, Wednesday two and
                ' Thursday three, each to the Monday before. From Friday to Sunday week 1 starts on
                ' the next Monday.
                Return Date1.AddDays(-Date1.DayOfWeek + 1)
            Case Else
                While Date1.DayOfWeek <> DayOfWeek.Monday
                    Date1 = Date1.AddDays(1)

                End While
                Return Date1
        End Select
    End Function

    ''' <summary>
    ''' Returns the first Monday in the year 
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function FirstMondayInYear(Year As Integer, IsFirstFourDayWeek As Boolean) As DateTime
        If IsFirstFourDayWeek Then
            Return Dates.FirstFourDayWeekMonday(Year)
        End If
        Return Dates.FirstMondayInYear(Year)
    End Function

    ''' <summary>
    ''' Returns the first Monday in the year 
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FirstMondayInYear(Year As Integer) As DateTime
        Dim Date1 As New DateTime(Year, 1, 1)
        ' The loop runs at most six times.
        While Date1.DayOfWeek <> DayOfWeek.Monday
            Date1 = Date1.AddDays(1)
        End While
        Return Date1
    End Function

    Private Class SortComparer : Inherits Generic.Comparer(Of DateTime)
        Private ReadOnly Ascending As Boolean
        Public Sub New(ByVal Ascending As Boolean)
            Me.Ascending = Ascending
        End Sub
        Public Overrides Function Compare(ByVal x As DateTime, ByVal y As DateTime) As Integer
            Dim Result As Integer
            ' Equal dates leave Result at 0, so negating it for descending order keeps them equal.
            If Date.Compare(x, y) > 0 Then
                Result = 1
            ElseIf Date.Compare(x, y) < 0 Then
                Result = -1
            End If
            If Not Ascending Then
                Result = -Result
            End If
            Return Result
        End Function
    End Class


    Public Sub SortAscending()
        Sort(True)
    End Sub

    Public Sub SortDescending()
        Sort(False)
    End Sub

    Public Overloads Sub [Sort](ByVal Ascending As Boolean)
        ' List.Sort is not stable, so the order of equal dates is not kept.
        MyBase.Sort(New Dates.SortComparer(Ascending))
    End Sub
End Class


''' <summary>
''' Wait for a specified number of seconds
''' </summary>
''' <remarks></remarks>
Public Class WaitFor

    Private Seconds As Double
    Private ElapseTime As DateTime

    ''' <summary>
    '''    Constructor for delay
    ''' </summary>
    ''' <param name="Seconds">Wait during that time</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Seconds As Double)
        Me.Seconds = Seconds
        ' The end time is fixed here, so time spent between construction and Wait counts toward
        ' the delay.
        ElapseTime = Now.AddSeconds(Seconds)
    End Sub

    ''' <summary>
    '''   Returns true when time has expired
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property [Elapsed]() As Boolean
        Get
            Return Now >= ElapseTime
        End Get
    End Property

    ''' <summary>
    ''' Waits without returning and without processing events
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Wait()
        ' Blocks the calling thread. On the UI thread the window stops repainting until this
        ' returns.
        Do
            ' Each pass sleeps the full period, and the loop repeats only when the clock has not
            ' reached the end time after a sleep. The checks use the wall clock Now, so a change
            ' to the system clock shortens or lengthens the wait.
            System.Threading.Thread.Sleep(Seconds * 1000)
        Loop Until Elapsed()
    End Sub

    ''' <summary>
    ''' Wait without returning and without processing events 
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Wait(ByVal Seconds As Double)
        Dim WF As New WaitFor(Seconds)
        WF.Wait()
    End Sub

    ''' <summary>
    ''' Waits while processing messages from the queue
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub WaitWithEvents()
        Do
            ' Pumping messages every 10 ms keeps the window responsive. Any event handler,
            ' including one that starts another wait, can run before this returns.
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Loop Until Elapsed()
    End Sub

    ''' <summary>
    ''' Wait while processing messages from the queue
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub WaitWithEvents(ByVal Seconds As Double)
        Dim WF As New WaitFor(Seconds)
        WF.WaitWithEvents()
    End Sub
End Class

''' <summary>
'''   Class to measure the elapsed time
''' </summary>
''' <remarks></remarks>
Public Class Measure

    ''' <summary>
    ''' Times are 100 ns ticks read from Now, so precision is limited to how often the system clock
    ''' updates.
    ''' </summary>
    Dim StartTime, StopTime As Long

    Sub New()
        Start()
    End Sub

    ''' <summary>
    '''    Start the time measurement
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Start()
        StartTime = Now.Ticks
    End Sub

    ''' <summary>
    '''   End the time measurement and returns time
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function [Stop]() As System.TimeSpan
        StopTime = Now.Ticks
        Return Elapsed()
    End Function

    ''' <summary>
    ''' Returns elapsed time between start to now
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Elapsed() As System.TimeSpan
        ' StopTime stays zero until Stop runs, which marks the measurement as still running. Start
        ' does not reset it, so after one Stop, Elapsed keeps using the stored stop time.
        If StopTime > 0 Then
            Return New TimeSpan(StopTime - StartTime)
        Else
            Return New TimeSpan(Now.Ticks - StartTime)
        End If
    End Function

End Class
End Namespace
