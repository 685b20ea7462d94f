Option Compare Text

Namespace Country
    Public Class [Get]
        ''' <summary>Return the ISO country code find in CountryText.</summary>
        ''' <param name="CountryText">Country name to convert to a code.</param>
        ''' <returns>The ISO country code or empty string if not detected.</returns>
        Public Shared Function CountryCodeOf(ByVal CountryText As String) As String
            Dim UCaseCountry As String = CountryText.ToUpper, Key As String = Left(UCaseCountry, 4)
            Select Case Key
                Case "ITAL" : Return "IT"
                Case "DEUT", "GERM" : Return "DE"
                Case "ÖSTE" : Return "AT"
                Case "AUST"
                    ' AUST begins both AUSTRIA and AUSTRALIA, so the longer prefix decides.
                    If UCaseCountry.StartsWith("AUSTRAL") Then Return String.Empty
                    Return "AT"
                Case "FRAN" : Return "FR"
                Case "SPAN", "ESPA" : Return "ES"
                Case "POLE", "POLO" : Return "PL"
                Case "HOLL", "NIED", "NEDE" : Return "NL"
                Case "SVIZ"
                    Return "CH"
                Case "SCHW"
                    ' SCHW begins both SCHWEIZ and SCHWEDEN, so the longer prefix decides.
                    If UCaseCountry.StartsWith("SCHWEIZ") Then Return "CH"
                    If UCaseCountry.StartsWith("SCHWED") Then Return "SE"
                    Return String.Empty
                Case Else
                    Return String.Empty
            End Select
        End Function
    End Class
End Namespace
