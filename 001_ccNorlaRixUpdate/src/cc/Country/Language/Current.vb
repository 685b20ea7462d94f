' Holds one shared culture and language selection for the whole process, exposed as a two-letter
' culture code, a language code limited to DE, IT or EN, and a Languages value. Reads chain
' lazily: Language goes through LanguageId, which derives from CultureId on first use, and
' CultureId falls back to the current culture.
Imports Microsoft.Win32

Namespace cc.Country.Language
Public Class Current

    Private Shared mCultureId As String
    Private Shared mLanguageId As String


    Public Shared Property CultureId() As String
        Get
            ' Comparing a String to Nothing is true for both Nothing and an empty string, so
            ' assigning an empty value makes the next read fall back to the culture again.
            If mCultureId = Nothing Then mCultureId = Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToUpper
            Return mCultureId
        End Get
        Set(value As String)
            mCultureId = value
        End Set
    End Property

    Public Shared Property LanguageId() As String
        Get
            ' The mapping runs only while no language is cached, so a later change to CultureId
            ' does not alter it; for example, culture FR gives EN.
            If mLanguageId = "" Then
                Select Case CultureId
                    Case "DE"
                        mLanguageId = "DE"
                    Case "IT"
                        mLanguageId = "IT"
                    Case Else
                        mLanguageId = "EN"
                End Select
            End If
            Return mLanguageId
        End Get
        Set(value As String)
            Select Case value
                Case "DE", "IT"
                    mLanguageId = value
                Case Else
                    mLanguageId = "EN"
            End Select
        End Set
    End Property

    Public Shared Property Language() As Languages
        Get
            Select Case LanguageId
                Case "DE"
                    Return Languages.German
                Case "IT"
                    Return Languages.Italian
                Case Else
                    Return Languages.English
            End Select
        End Get
        Set(value As Languages)
            Select Case value
                Case Languages.German
                    mLanguageId = "DE"
                Case Languages.Italian
                    mLanguageId = "IT"
                Case Else
                    mLanguageId = "EN"
            End Select
        End Set
    End Property

End Class
End Namespace
