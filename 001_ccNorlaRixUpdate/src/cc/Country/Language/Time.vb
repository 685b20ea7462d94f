' Returns the German, Italian or English word for time units from year down to minute. Each unit
' has a parameterless form that uses Current.Language and an overload that takes an explicit
' Languages value, where any value other than German or Italian gives English.
Namespace cc.Country.Language
Public Class Time

    ''' <summary>
    ''' Inside the class, this call resolves to the overload below, not to the Visual Basic runtime
    ''' function of the same name.
    ''' </summary>
    Public Shared Function Year() As String
        Return Year(Current.Language)
    End Function

    ''' <summary>
    ''' An explicit Languages argument bypasses the shared selection in Current.
    ''' </summary>
    Public Shared Function Year(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Jahr"
            Case Languages.Italian : Return "Anno"
            Case Else : Return "Year"
        End Select
    End Function

    Public Shared Function Semester() As String
        Return Semester(Current.Language)
    End Function

    ''' <summary>
    ''' German and English share the same word here, so only Italian differs.
    ''' </summary>
    Public Shared Function Semester(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Semester"
            Case Languages.Italian : Return "Semestre"
            Case Else : Return "Semester"
        End Select
    End Function

    Public Shared Function Quarter() As String
        Return Quarter(Current.Language)
    End Function

    Public Shared Function Quarter(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Trimester"
            Case Languages.Italian : Return "Trimestre"
            Case Else : Return "Quarter"
        End Select
    End Function

    Public Shared Function Bimester() As String
        Return Bimester(Current.Language)
    End Function

    ''' <summary>
    ''' German and English both return Bimester, so only the Italian form differs.
    ''' </summary>
    Public Shared Function Bimester(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Bimester"
            Case Languages.Italian : Return "Bimestre"
            Case Else : Return "Bimester"
        End Select
    End Function

    ''' <summary>
    ''' The language is read at each call, so a change to Current.Language affects every later call.
    ''' </summary>
    Public Shared Function Month() As String
        Return Month(Current.Language)
    End Function

    Public Shared Function Month(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Monat"
            Case Languages.Italian : Return "Mese"
            Case Else : Return "Month"
        End Select
    End Function

    Public Shared Function Week() As String
        Return Week(Current.Language)
    End Function

    Public Shared Function Week(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Woche"
            Case Languages.Italian : Return "Settimana"
            Case Else : Return "Week"
        End Select
    End Function

    ''' <summary>
    ''' Like Year, the parameterless Day, Hour and Minute resolve to this class's own overloads and
    ''' not to the runtime date functions that share their names.
    ''' </summary>
    Public Shared Function Day() As String
        Return Day(Current.Language)
    End Function

    Public Shared Function Day(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Tag"
            Case Languages.Italian : Return "Giorno"
            Case Else : Return "Day"
        End Select
    End Function

    Public Shared Function Hour() As String
        Return Hour(Current.Language)
    End Function

    Public Shared Function Hour(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Stunde"
            Case Languages.Italian : Return "Ora"
            Case Else : Return "Hour"
        End Select
    End Function

    Public Shared Function Minute() As String
        Return Minute(Current.Language)
    End Function

    ''' <summary>
    ''' German and English give the same word here.
    ''' </summary>
    Public Shared Function Minute(Language As Languages) As String
        Select Case Language
            Case Languages.German : Return "Minute"
            Case Languages.Italian : Return "Minuto"
            Case Else : Return "Minute"
        End Select
    End Function

End Class
End Namespace
