' Turns decimals into display strings by building a custom pattern of "#", "0", "," and "." and
' handing it to Format, which applies the current culture's separators. String inputs are first
' parsed either with Val or with culture-aware IsNumeric/CDec, as chosen by a flag. Both overloads
' that take a Formats object just unpack its fields into the optional parameters.
Namespace NorlaRix.Formats
Public Class Numbers

    Public Shared ReadOnly Property DecimalSeparator As Char
        Get
            ' Takes only the first character of the current culture's currency decimal separator.
            Return CChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
        End Get
    End Property
    Public Shared ReadOnly Property GroupSeparator As Char
        Get
            Return CChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator)
        End Get
    End Property


    Public Class Formats
        Public Decimals As Integer = 2
        Public FixedDecimals As Boolean = True ' If True I show 20,40,60 otherwise 20,4,6
        Public Separator As Boolean = True ' => I show 2.000,20 otherwise 2000,20
        Public ValueIsFormated As Boolean ' If True... i convert from a string  2.000,42 into Dec
        Public ReturnZero As Boolean
    End Class

    Public Shared Function NumericFormat(Value As Decimal, Optional ByVal Decimals As Integer = 2, Optional ByVal FixedDecimals As Boolean = True, Optional ByVal Separator As Boolean = True, Optional ByVal ReturnZero As Boolean = False) As String
        ' Zero never reaches Format: it gives an empty string unless ReturnZero asks for "0".
        If Value = 0 Then
            If ReturnZero Then Return "0"
            Return String.Empty
        End If

        ' "#,#" turns on group separators, and DecimalsPattern holds a dot plus eight
        ' placeholders, so at most eight decimals are possible. For Decimals = 2 with
        ' FixedDecimals, the "#"s become "0"s and Substring(0, 3) adds ".00", giving "#,#.00".
        ' Without FixedDecimals the eight optional "#" digits drop trailing zeros. Decimals above
        ' 8 make Substring run past the nine-character string and throw.
        Dim Pattern = "#,#"
        Dim DecimalsPattern = ".########"
        If Decimals > 0 Then
            If FixedDecimals Then
                DecimalsPattern = DecimalsPattern.Replace("#", "0")
                Pattern &= DecimalsPattern.Substring(0, Decimals + 1)
            Else
                Pattern &= DecimalsPattern
            End If
            ' Forces a leading zero below one, so 0.5 under "#,0.00" prints as 0.50 rather than
            ' .50; negative values match this test as well.
            If Value < 1 Then
                Pattern = Pattern.Replace("#.", "0.")
            End If
        End If
        ' Dropping the comma leaves no grouping, so 2000.2 prints as 2000.20 in place of 2,000.20.
        If Separator = False Then Pattern = Pattern.Replace(",", "")

        Return Format(Value, Pattern)
    End Function
    Public Shared Function NumericFormat(Value As String, Optional ByVal IsFormated As Boolean = False, Optional ByVal Decimals As Integer = 2, Optional ByVal FixedDecimals As Boolean = True, Optional ByVal Separator As Boolean = True, Optional ByVal ReturnZero As Boolean = False) As String
        Dim theDec As Decimal
        ' IsFormated picks the culture-aware parser; otherwise Val reads the text.
        If IsFormated Then theDec = ValueOfFormated(Value) Else theDec = ValueOf(Value)
        Return NumericFormat(theDec, Decimals, FixedDecimals, Separator, ReturnZero)
    End Function
    Public Shared Function NumericFormat(Value As Decimal, Formats As Formats) As String
        Return NumericFormat(Value, Formats.Decimals, Formats.FixedDecimals, Formats.Separator, Formats.ReturnZero)
    End Function
    Public Shared Function NumericFormat(Value As String, Formats As Formats) As String
        Return NumericFormat(Value, Formats.ValueIsFormated, Formats.Decimals, Formats.FixedDecimals, Formats.Separator, Formats.ReturnZero)
    End Function

    ''' <summary>
    ''' Conversion from any value in String format to its value in Decimal format
    ''' </summary>
    Public Shared Function ValueOf(Value As String) As Decimal
        ' Val reads digits with "." as the decimal point whatever the culture and stops at the
        ' first character it cannot use, so "2.000,42" yields 2 and "abc" yields 0.
        Return Val(Value)
    End Function
    ''' <summary>
    '''  Conversion from any value in formatted String format to its value in Decimal format
    ''' </summary>
    Public Shared Function ValueOfFormated(Value As String) As Decimal
        ' IsNumeric and CDec follow the current culture, so "2.000,42" becomes 2000.42 where "."
        ' groups and "," marks decimals; text that is not numeric leaves the default 0.
        Dim retVal As Decimal
        If IsNumeric(Value) Then retVal = CDec(Value)
        Return retVal
    End Function


End Class
End Namespace
