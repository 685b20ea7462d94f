' Returns the word for a time unit, from year down to minute, in German, in Italian or, for any
' other language, in English. Each unit has a parameterless overload that uses
' World.Current.LanguageId and one that takes an explicit language id.
Namespace Country.Text

  Public Class Time

    Public Shared Function Year() As String
      ' Inside the class this call binds to the Year overload below rather than the Visual Basic
      ' runtime's Year function, since class members take precedence; the same holds for Month,
      ' Day, Hour and Minute.
      Return Year(World.Current.LanguageId)
    End Function

    Public Shared Function Year(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          Return "Jahr"
        Case World.LanguageIds.Italian
          Return "Anno"
        ' Every language other than German and Italian falls back to English, here and in each
        ' function below.
        Case Else
          Return "Year"
      End Select

    End Function

    Public Shared Function Semester() As String
      Return Semester(World.Current.LanguageId)
    End Function

    Public Shared Function Semester(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          ' German and English share the same spelling here, as they do for Bimester and Minute.
          Return "Semester"
        Case World.LanguageIds.Italian
          Return "Semestre"
        Case Else
          Return "Semester"
      End Select

    End Function

    Public Shared Function Quarter() As String
      Return Quarter(World.Current.LanguageId)
    End Function

    Public Shared Function Quarter(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          ' German uses Trimester for a quarter.
          Return "Trimester"
        Case World.LanguageIds.Italian
          Return "Trimestre"
        Case Else
          Return "Quarter"
      End Select

    End Function

    ''' <summary>
    ''' Bimester names a two-month period in all three languages.
    ''' </summary>
    Public Shared Function Bimester() As String
      Return Bimester(World.Current.LanguageId)
    End Function

    Public Shared Function Bimester(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          Return "Bimester"
        Case World.LanguageIds.Italian
          Return "Bimestre"
        Case Else
          Return "Bimester"
      End Select

    End Function

    Public Shared Function Month() As String
      Return Month(World.Current.LanguageId)
    End Function

    Public Shared Function Month(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          Return "Monat"
        Case World.LanguageIds.Italian
          Return "Mese"
        Case Else
          Return "Month"
      End Select

    End Function

    Public Shared Function Week() As String
      Return Week(World.Current.LanguageId)
    End Function

    Public Shared Function Week(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          Return "Woche"
        Case World.LanguageIds.Italian
          Return "Settimana"
        Case Else
          Return "Week"
      End Select

    End Function

    Public Shared Function Day() As String
      Return Day(World.Current.LanguageId)
    End Function

    Public Shared Function Day(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          Return "Tag"
        Case World.LanguageIds.Italian
          Return "Giorno"
        Case Else
          Return "Day"
      End Select

    End Function

    Public Shared Function Hour() As String
      Return Hour(World.Current.LanguageId)
    End Function

    Public Shared Function Hour(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          Return "Stunde"
        Case World.LanguageIds.Italian
          Return "Ora"
        Case Else
          Return "Hour"
      End Select

    End Function

    Public Shared Function Minute() As String
      Return Minute(World.Current.LanguageId)
    End Function

    Public Shared Function Minute(ByVal LanguageId As World.LanguageIds) As String

      Select Case LanguageId
        Case World.LanguageIds.German
          Return "Minute"
        Case World.LanguageIds.Italian
          Return "Minuto"
        Case Else
          Return "Minute"
      End Select

    End Function

  End Class

End Namespace
