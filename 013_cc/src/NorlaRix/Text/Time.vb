Namespace NorlaRix.Text
  ''' <summary>
  ''' Dates in settings fields (DataBox, Bag, LayoutMaster, registry values): the OLE Automation day
  ''' number with "." as decimal point, as [To].DateField writes it. The date readers
  ''' (DataBox.DateValue, LayoutMaster.DateValue) read the same number back.
  ''' </summary>
  Public Class Time

    <Flags()>
    Public Enum DateComponents
      [Date] = 1
      Time = 2
      All = [Date] Or Time
    End Enum

    Public Shared Function ToField(ByVal Value As Date) As String
      Return ToField(Value, DateComponents.All)
    End Function

    ''' <summary>
    ''' Date keeps the whole days only, Time the fraction of the day only.
    ''' </summary>
    Public Shared Function ToField(ByVal Value As Date, ByVal Components As DateComponents) As String
      Select Case Components
        Case DateComponents.Date
          Value = Value.Date
        Case DateComponents.Time
          Value = Date.FromOADate(0).Add(Value.TimeOfDay)
      End Select
      Return [To].DateField(Value)
    End Function

    ''' <summary>
    ''' An empty field or 0 gives Date.MinValue.
    ''' </summary>
    Public Shared Function FromField(ByVal Value As String) As Date
      If Val(Value) <> 0 Then
        Return Date.FromOADate(Val(Value))
      Else
        Return Date.MinValue
      End If
    End Function
  End Class
End Namespace
