' Stores the current language: SetLanguage maps the short code de to German, it to Italian and
' anything else to English. Before that call, Language returns German, the zero value.
Partial Public Class World

#Region "Lists"

   Shared mLanguage As LanguageIds

   Shared Sub SetLanguage()
      Select Case Application.Language.Short
         Case "de"
            mLanguage = LanguageIds.German
         Case "it"
            mLanguage = LanguageIds.Italian
         Case Else
            mLanguage = LanguageIds.English
      End Select
   End Sub

   Shared ReadOnly Property Language() As LanguageIds
      Get
         Return mLanguage
      End Get
   End Property

#End Region

End Class
