Namespace NorlaRix.Time
<Serializable()>
Public Class Months : Inherits List(Of Month)

    Sub New()

    End Sub

    ''' <summary>
    ''' Same rules as Semesters.From: only the two months are used, and every entry takes OfDate's
    ''' year.
    ''' </summary>
    Sub From(OfDate As Date, ToDate As Date)

        Me.Clear()

        For i As Integer = OfDate.Month To ToDate.Month
            Me.Add(New Month(New Date(OfDate.Year, i, 1)))
        Next

    End Sub

End Class
End Namespace
