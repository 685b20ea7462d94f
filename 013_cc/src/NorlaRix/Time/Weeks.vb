Namespace NorlaRix.Time
<Serializable()>
Public Class Weeks : Inherits List(Of Week)

    Sub New()

    End Sub

    ''' <summary>
    ''' Every week from the one holding OfDate to the one holding ToDate.
    ''' </summary>
    Sub From(OfDate As Date, ToDate As Date)

        Me.Clear()

        Dim Date1 As Date = New Week(OfDate).FirstDate
        Do Until Date1 > ToDate
            Me.Add(New Week(Date1))
            Date1 = Date1.AddDays(7)
        Loop

    End Sub

    ReadOnly Property Length As Integer
        Get
            Return Count
        End Get
    End Property

End Class
End Namespace
