Namespace NorlaRix.Time
  ''' <summary>
  ''' A minute slot: the inherited Hour holds the day and the hour, and mMinute holds 0..59. Seconds
  ''' are never kept.
  ''' </summary>
  <Serializable()> _
  Public Class Minute
    Inherits Hour
    Private mHourUnit As Hour
    Private mMinute As Integer

    Public Sub New(ByVal Time As DateTime)
      Me.Time = Time
    End Sub

    ''' <summary>
    ''' The returned Hour is cached and refreshed from the date and hour on each read.
    ''' </summary>
    Public ReadOnly Property Hour() As Hour
      Get
        If mHourUnit Is Nothing Then
          mHourUnit = New Hour(MyBase.Time)
        Else
          mHourUnit.Time = MyBase.Time
        End If
        Return mHourUnit
      End Get
    End Property

    Public Shadows Property Value() As Integer
      Get
        Return mMinute
      End Get
      Set(ByVal Value As Integer)
        If Value < 0 Or Value > 59 Then
          Throw New System.Exception("Value is out of range: (" & Value.ToString & ") 0..59")
        End If
        mMinute = Value
      End Set
    End Property

    Public Shadows Property Time() As Date
      Get
        ' The date and hour plus mMinute, for example 15 Mar 14:00 plus 30 gives 15 Mar 14:30.
        Return MyBase.Time.AddMinutes(mMinute)
      End Get
      Set(ByVal Value As Date)
        MyBase.Time = Value
        Me.Value = Value.Minute
      End Set
    End Property

    ''' <summary>
    ''' AddMinutes rolls across the hour and the day, so 23:59 + 2 gives 00:01 of the next day.
    ''' </summary>
    Public Shared Operator +(ByVal Minute As Minute, ByVal Minutes As Integer) As Minute
      Return New Minute(Minute.Time.AddMinutes(Minutes))
    End Operator

    ''' <summary>
    ''' 90 minutes give "1:30", or "1.50" as decimal hours; IsIncludeUnits adds " h".
    ''' </summary>
    Public Shared Function MinutesText(ByVal Minutes As Integer, ByVal IsAsDecimal As Boolean, ByVal IsIncludeUnits As Boolean) As String
      If IsAsDecimal Then
        MinutesText = (Minutes / 60).ToString("0.00")
      Else
        If Minutes < 0 Then MinutesText = "-" Else MinutesText = String.Empty
        MinutesText &= (Math.Abs(Minutes) \ 60).ToString & Separator & (Math.Abs(Minutes) Mod 60).ToString("00")
      End If
      If IsIncludeUnits Then MinutesText &= " h"
    End Function
  End Class

End Namespace
