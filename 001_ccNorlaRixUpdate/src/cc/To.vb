' Chooses among three texts supplied by the caller, using the current culture's two-letter
' language code, which is read once and cached. Any code other than DE or IT returns the English
' text.
Namespace cc
Public Class [To]

    Private Shared mLanguage As String

    Public Shared Function Language(DE As String, IT As String, EN As String) As String
        Select Case LanguageId
            Case "DE" : Return DE
            Case "IT" : Return IT
            Case Else : Return EN
        End Select
    End Function

    Public Shared ReadOnly Property LanguageId() As String
        Get
            If mLanguage = Nothing Then mLanguage = Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToUpper
            Return mLanguage
        End Get
    End Property


End Class
End Namespace
