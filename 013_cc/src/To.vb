' Turns values into display and storage text and reads such text back. [To] formats booleans,
' decimals, integers, time spans, dates and times. It picks one of three DE/IT/EN texts by the
' application language or through the dictionary in World.Current, reads a decimal from loosely
' typed text, groups phone numbers and leading-zero values, and encodes integers in base 64. From
' parses fixed-width and separated date and time strings into Date values and decodes the base-64
' numbers with the same Base64Table that [To] takes its digits from. Most formatters return an
' empty string for zero or an unset date, and most parsers return Date.MinValue for text of the
' wrong length. Option Compare Text makes every string comparison below, such as Value > "", a
' culture-aware text comparison in which Nothing compares like an empty string.
Option Compare Text

Imports System.Globalization
Imports cc.NorlaRix

''' <summary>
''' Every member is Shared; the brackets are needed because To is a Visual Basic keyword.
''' </summary>
Public Class [To]
    
#Region "Boolean To"
    ''' <summary>
    ''' Maps True to "1" and False to "0"; it never returns an empty string or Nothing.
    ''' </summary>
    Public Shared Function OneOrNull(ByVal Value As Boolean) As String
        If Value = True Then
            Return "1"
        Else
            Return "0"
        End If
    End Function
#End Region

#Region "Rtf to Plain Text"
    ''' <summary>
    ''' All parsing is done by cc.NorlaRix.Text.RtfConverter; this only builds one for the given
    ''' text and returns its plain-text result.
    ''' </summary>
    Public Shared Function PlainText(ByVal RtfText As String) As String
        Dim TR As New cc.NorlaRix.Text.RtfConverter(RtfText)
        Return TR.ToPlainText()
    End Function
#End Region

#Region "Numeric/Text"
#Region "Standard Number"
    ''' <summary>
    ''' Zero becomes an empty string rather than "0". With Decimals 2 the format is "#,0.00", so
    ''' 1234.5 gives "1,234.50" under an English culture; group and decimal marks come from the
    ''' current culture.
    ''' </summary>
    Public Shared Function Text(ByVal Value As Decimal, ByVal Decimals As Integer) As String
        If Value = 0 Then Return String.Empty
        If Decimals >= 0 Then
            Return Value.ToString("#,0." & New String("0"c, Decimals))
        Else
            ' A negative Decimals means no fixed precision: up to twelve decimals are shown and
            ' trailing zeros are dropped, so 1.50 gives "1.5".
            Return Value.ToString("#,0.############")
        End If
    End Function

    ''' <summary>
    ''' Zero returns an empty string. With ShowSeparator, 1234567 gives "1,234,567" under an English
    ''' culture, and without it "1234567"; negatives keep their minus sign.
    ''' </summary>
    Public Shared Function Text(ByVal Value As Int32, ByVal ShowSeparator As Boolean) As String
        If Value = 0 Then Return ""
        If ShowSeparator Then
            Return Value.ToString("#,#")
        Else
            Return Value.ToString("#")
        End If
    End Function

    ''' <summary>
    ''' Same rules as the Int32 overload, for 64-bit values.
    ''' </summary>
    Public Shared Function Text(ByVal Value As Int64, ByVal ShowSeparator As Boolean) As String
        If Value = 0 Then Return ""
        If ShowSeparator Then
            Return Value.ToString("#,#")
        Else
            Return Value.ToString("#")
        End If
    End Function

    ''' <summary>
    ''' Like the two-argument Decimal overload, but ShowSeparator chooses whether group marks
    ''' appear; 1234.5 with Decimals 3 and no separator gives "1234.500".
    ''' </summary>
    Public Shared Function Text(ByVal Value As Decimal, ByVal Decimals As Integer, ByVal ShowSeparator As Boolean) As String
        If Value = 0 Then Return ""
        If Decimals >= 0 Then
            If ShowSeparator Then
                Return Value.ToString("#,0." & New String("0"c, Decimals))
            Else
                Return Value.ToString("0." & New String("0"c, Decimals))
            End If
        Else
            If ShowSeparator Then
                Return Value.ToString("#,0.############")
            Else
                Return Value.ToString("0.############")
            End If
        End If
    End Function

    ''' <summary>
    ''' Always shows group marks and allows up to thirteen decimals with trailing zeros removed;
    ''' zero gives an empty string.
    ''' </summary>
    Public Shared Function Text(ByVal Value As Decimal) As String
        If Value = 0 Then Return ""
        Return Value.ToString("#,0.#############")
    End Function
#End Region

#Region "Timespan"
    Public Shared Function Text(ByVal TimeSpan As TimeSpan) As String
        Return Text(TimeSpan, True)
    End Function
    ''' <summary>
    ''' Builds an optional day part and then a clock part. For 1 day 2 h 3 min 4 s in English this
    ''' gives "1 days, 02:03:04", or "1 days, 02:03" without seconds. Below one minute only the
    ''' seconds are written, such as "45 sec".
    ''' </summary>
    Public Shared Function Text(ByVal TimeSpan As TimeSpan, ByVal IsIncludeSecs As Boolean) As String
        Dim DisplayText As String = ""
        ' Int cuts TotalDays to whole days; the clock part uses the Hours component (0–23), so
        ' those days are not counted twice.
        If TimeSpan.TotalDays >= 1 Then
            DisplayText &= Int(TimeSpan.TotalDays) & [To].Language("Tage", "gg.", "days") & ", "
        End If

        If TimeSpan.TotalMinutes >= 1 Then
            DisplayText &= Int(TimeSpan.Hours).ToString("00") & ":"
            If IsIncludeSecs Then
                DisplayText &= Int(TimeSpan.Minutes).ToString("00")
                DisplayText &= ":" & Int(TimeSpan.Seconds).ToString("00")
            Else
                ' Minutes*60+Seconds over 60 is truncated by Int back to the minute value, so
                ' seconds never round up: 3 min 59 s gives "03".
                DisplayText &= Int((TimeSpan.Minutes * 60 + TimeSpan.Seconds) / 60).ToString("00")
            End If
        Else
            ' Reached only when the whole span is under a minute, so no day part has been written
            ' before it.
            DisplayText &= Int(TimeSpan.Seconds) & " " & [To].Language("Sek.", "sec", "sec")
        End If
        Return DisplayText
    End Function

    ''' <summary>
    ''' Builds a span from a minute count; 90 gives "01:30".
    ''' </summary>
    Public Overloads Shared Function ToMinutes(ByVal Minutes As Integer) As String
        Return ToMinutes(New TimeSpan(0, Minutes, 0))
    End Function

    Public Overloads Shared Function ToMinutes(ByVal TS As TimeSpan) As String
        Return ToMinutes(TS, False)
    End Function
    ''' <summary>
    ''' Without IncludeNull, a zero span gives an empty string, and seconds are always dropped. From
    ''' one day on the text is days:hours:minutes, so 26 h 5 min gives "01:02:05". Below one day
    ''' TotalHours is used, so 90 min gives "01:30".
    ''' </summary>
    Public Overloads Shared Function ToMinutes(ByVal TS As TimeSpan, ByVal IncludeNull As Boolean) As String
        If Not IncludeNull AndAlso TS.TotalSeconds = 0 Then Return ""

        If TS.TotalDays >= 1 Then
            Return Int(TS.TotalDays).ToString("00") & ":" & Int(TS.Hours).ToString("00") & ":" & Int(TS.Minutes).ToString("00")
        Else
            Return Int(TS.TotalHours).ToString("00") & ":" & Int(TS.Minutes).ToString("00")
        End If
    End Function

    Public Overloads Shared Function ToSeconds(ByVal TS As TimeSpan) As String
        Return ToSeconds(TS, False)
    End Function
    ''' <summary>
    ''' Like ToMinutes but with seconds, in three widths: 25 h gives "01:01:00:00", 3725 s gives
    ''' "01:02:05" and 65 s gives "00:01:05". Under one hour the hour field is a fixed "00".
    ''' </summary>
    Public Overloads Shared Function ToSeconds(ByVal TS As TimeSpan, ByVal IncludeNull As Boolean) As String
        If Not IncludeNull AndAlso TS.TotalSeconds = 0 Then Return ""
        If TS.TotalDays >= 1 Then
            Return Int(TS.TotalDays).ToString("00") & ":" & Int(TS.Hours).ToString("00") & ":" & Int(TS.Minutes).ToString("00") & ":" & Int(TS.Seconds).ToString("00")
        ElseIf TS.TotalHours >= 1 Then
            Return Int(TS.TotalHours).ToString("00") & ":" & Int(TS.Minutes).ToString("00") & ":" & Int(TS.Seconds).ToString("00")
        Else
            Return "00:" & Int(TS.Minutes).ToString("00") & ":" & Int(TS.Seconds).ToString("00")
        End If
    End Function
#End Region

#End Region

#Region "Text"

#Region "Convert kürzzel to complete Language text"

#Region "Application Language"
    ''' <summary>
    ''' Übergibt den Text der aktuellen Laguage (DE/EN/IT)
    ''' </summary>
    ''' <param name="DE">Deutsch</param>
    ''' <param name="IT">Italienisch</param>
    ''' <param name="EN">Englisch</param>
    ''' <returns>Gibt den Text in der aktuellen Applikations-Sprache zurück</returns>
    ''' <remarks></remarks>
    Public Shared Function Language(ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
        ' Without an own dictionary the choice is fixed: German and Italian return their own
        ' texts, and every other language id returns the English text. With the dictionary, all
        ' three texts go to World.Current.Translation together with the current language.
        If World.Current.IsUseOwnDictionary = False Then
            Select Case Application.LanguageId
                Case World.LanguageIds.German
                    Return DE
                Case World.LanguageIds.Italian
                    Return IT
                Case Else
                    Return EN
            End Select
        Else
            Return World.Current.Translation.GetTranslation(Application.LanguageId, DE, IT, EN)
        End If
    End Function
#End Region

#Region "Custome Language"
    ''' <summary>
    ''' Übergibt den Text der aktuellen Laguage (DE/EN/IT)
    ''' </summary>
    ''' <param name="Language">Custome-Language</param>
    ''' <param name="DE">Deutsch</param>
    ''' <param name="IT">Italienisch</param>
    ''' <param name="EN">Englisch</param>
    ''' <returns>Gibt den Text in der übergebenen Sprache zurück</returns>
    ''' <remarks></remarks>
    Public Shared Function CLanguage(ByVal Language As World.LanguageIds, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
        If World.Current.IsUseOwnDictionary = False Then
            ' Comparing an enum with Nothing tests for its zero value, so a zero id falls back to
            ' Application.LanguageId. This fallback applies only on this branch; the dictionary
            ' call below receives the caller's id unchanged.
            If Language = Nothing Then Language = Application.LanguageId
            Select Case Language
                Case World.LanguageIds.German
                    Return DE
                Case World.LanguageIds.Italian
                    Return IT
                ' An Empty id that reaches the Select gets the German text.
                Case World.LanguageIds.Empty
                    Return DE
                Case Else
                    Return EN
            End Select
        Else
            Return World.Current.Translation.GetTranslation(Language, DE, IT, EN)
        End If
    End Function
#End Region
#End Region

#Region "Translation"
    ''' <summary>
    ''' Übergibt die Übersetzung für das Wort, wenn ein Übersetzungs-Objekt in World angegeben ist.
    ''' </summary>
    ''' <param name="ModuleName">Bezeichnung des Programms</param>
    ''' <param name="Context">Bezeichnung des Bereichs (z.B. Seitenname). Wird nur benötigt, um doppelte Einträge zu erkennen</param>
    ''' <param name="DE">Bezeichnung in Deutsch</param>
    ''' <param name="IT">Bezeichnung in Italienisch</param>
    ''' <param name="EN">Bezeichnung in Englisch</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Translation(ByVal ModuleName As String, ByVal Context As String, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
        ' Same selection as Language. The module and context names matter only when the dictionary
        ' is used, where they are passed on to GetTranslation.
        If World.Current.IsUseOwnDictionary = False Then
            Select Case Application.LanguageId
                Case World.LanguageIds.German
                    Return DE
                Case World.LanguageIds.Italian
                    Return IT
                Case Else
                    Return EN
            End Select
        Else
            Return World.Current.Translation.GetTranslation(ModuleName, Context, Application.LanguageId, DE, IT, EN)
        End If
    End Function
#End Region

#Region "Enter to Text"
    ''' <summary>
    ''' Übersetzt ein Kontextenter (VbCrLf) in das richtige Enter-Zeichen.
    ''' Für HTML ist dieses &lt;br&gt;
    ''' </summary>
    ''' <param name="Text"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function EnterText(ByVal Text As String) As String
        ' Only the CR+LF pair is replaced, each by [Get].EnterSign() followed by a space; a lone
        ' CR or LF stays. Nothing gives an empty string.
        If Text IsNot Nothing Then
            Return Text.Replace(vbCrLf, [Get].EnterSign() & " ")
        Else
            Return String.Empty
        End If
    End Function
#End Region

#End Region

#Region "TextNumber => DecimalNumber"

#Region "Decimal"
    ''' <summary>
    ''' Reads a decimal from text typed with either "." or the culture's decimal mark. Val does the
    ''' conversion: it always takes "." as the decimal point, ignores the culture and stops at the
    ''' first character it cannot read.
    ''' </summary>
    Public Shared Function [Decimal](ByVal Value As String) As Decimal
        ' An empty string or Nothing passes this test and returns Nothing, which for Decimal is 0.
        If Value <= "" Then Return Nothing

        ' Group marks are removed first unless the culture's group mark is "." itself. Under an
        ' English culture "1,234.5" becomes "1234.5" and then 1234.5.
        If CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator <> "." Then Value = Value.ToString.Replace(CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator, String.Empty)

        ' Any "." is left for Val to read as the decimal point.
        If Value.IndexOf(".") >= 0 Then
            Return CDec(Val(Value))
        ElseIf Value.IndexOf(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) >= 0 Then
            Return CDec(Val(Value.ToString.Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")))
        Else
            ' When neither mark is present, the rightmost character that is not a digit or a sign
            ' is taken as the decimal point, so "12x5" becomes "12.5". Used as a statement, Mid$
            ' overwrites that character in place.
            For i As Integer = Value.Length To 1 Step -1
                Dim MidText As String = Mid(Value, i, 1)
                If MidText < "0" OrElse MidText > "9" Then
                    If MidText <> "+" AndAlso MidText <> "-" Then
                        Mid$(Value, i, 1) = "."
                        Return CDec(Val(Value))
                    End If
                End If
            Next
            ' Text made only of digits and signs goes to Val unchanged, so "1234" gives 1234.
            Return CDec(Val(Value))
        End If
    End Function
#End Region

#End Region

#Region "Number In Text"
    Public Shared Function NumberField(ByVal Value As Decimal) As String
        Return NumberField(Value, True)
    End Function
    Public Shared Function NumberField(ByVal Value As Decimal, ByVal IncludeNull As Boolean) As String
        ' Decimal.ToString keeps the value's scale and writes no group marks. Only the culture's
        ' decimal mark is swapped for ".", so 12.5 under a culture with "," gives "12.5".
        Dim aStr As String = Value.ToString.Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        ' Only the exact text "0" counts as zero. A zero with scale, such as 0.00, becomes "0.00"
        ' and is kept.
        If IncludeNull = False AndAlso aStr = "0" Then Return String.Empty
        Return aStr
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull.Value; any other value is converted by its own ToAdo.
    ''' </summary>
    Public Shared Function AdoField(ByVal Value As cc.NorlaRix.Numeric.eDecimalValue) As Object
        If Value Is Nothing Then Return DBNull.Value
        Return Value.ToAdo
    End Function
#End Region

#Region "Date"

#Region "Date In Text"
    Public Shared Function DateField(ByVal Value As Date) As String
        ' ToOADate gives whole days from the OLE Automation base date plus the time of day as a
        ' fraction, so any noon gives a number ending in ".5".
        Dim d As Decimal = CDec(Value.ToOADate)
        Return NumberField(d, True)
    End Function

    ''' <summary>
    ''' Übergibt ein Datum als YYYY-MM-DD oder leeren Text, wenn Datum kleiner/gleich 01.01.0001
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Date_YYYY_MM_DD(ByVal Value As Date) As String
        ' Every date in year 1, not only Date.MinValue, gives an empty string.
        If Value.Year > 1 Then
            Return Value.ToString("yyyy" + "-" + "MM" + "-" + "dd")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Ausgabe eines Datums im Format YYYY-MM-DDTHH:mm:ss (2013-05-07T12:23:52)
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Date_YYYY_MM_DDTHH_MM_SS(ByVal Value As Date) As String
        ' In a .NET custom format ":" stands for the culture's time separator, while "T" and "-"
        ' are written as they are.
        If Value.Year > 1 Then
            Return Value.ToString("yyyy" + "-" + "MM" + "-" + "dd" + "T" + "HH" + ":" + "mm" + ":" + "ss")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Two-digit year, month and day without separators; dates in year 1 give an empty string.
    ''' </summary>
    Public Shared Function Date_YYMMDD(ByVal Value As Date) As String
        If Value.Year > 1 Then
            Return Value.ToString("yyMMdd")
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Function Date_DD_MM_YYYY(ByVal Value As Date) As String
        If Value.Year > 1 Then
            Return Value.ToString("dd" + "." + "MM" + "." + "yyyy")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Stricter than the formatters above: any year before 1901 gives an empty string. In this
    ''' format "/" stands for the culture's date separator.
    ''' </summary>
    Public Shared Function [Date](ByVal Value As Date) As String
        If Value.Equals(Date.MinValue) OrElse Value.Year < 1901 Then
            Return ""
        Else
            Return Value.ToString("dd" + "/" + "MM" + "/" + "yyyy")
        End If
    End Function

#Region "Time in Text"
    ''' <summary>
    ''' Uses the same 1901 cutoff, so time-only values from From's time parsers, which lie in year
    ''' 1, come out empty here. HH is the 24-hour clock.
    ''' </summary>
    Public Shared Function Time(ByVal Value As Date) As String
        If Value.Equals(Date.MinValue) OrElse Value.Year < 1901 Then
            Return ""
        Else
            Return Value.ToString("HH" + ":" + "mm")
        End If
    End Function

    Public Shared Function Time(ByVal Value As Date, ByVal IncludeSeconds As Boolean) As String
        If Value.Equals(Date.MinValue) OrElse Value.Year < 1901 Then
            Return ""
        ElseIf IncludeSeconds Then
            Return Value.ToString("HH" + ":" + "mm" + ":" + "ss")
        Else
            Return Value.ToString("HH" + ":" + "mm")
        End If
    End Function

#End Region

#End Region

#End Region

#Region "ToMinutes() / ToSeconds()"
    Public Shared Function MinutesText(ByVal Minutes As Integer, ByVal IsAsDecimal As Boolean, ByVal IsIncludeUnits As Boolean) As String
        ' All the work is done by NorlaRix.Time.Minute.MinutesText with the same arguments.
        Return NorlaRix.Time.Minute.MinutesText(Minutes, IsAsDecimal, IsIncludeUnits)
    End Function


#End Region

#Region "Number 64"
    ''' <summary>
    ''' Digit alphabet shared with From.Number64; a character's position is its digit value: A–Z are
    ''' 0–25, a–z 26–51, 0–9 52–61, "-" 62 and "_" 63.
    ''' </summary>
    Friend Shared Base64Table As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789-_"
    ''' <summary>
    ''' Writes the absolute value in base 64, most significant digit first, with "-" in front of
    ''' negatives. For 100: 100 mod 64 = 36 gives "k", then 100 \ 64 = 1 gives "B", so the result is
    ''' "Bk". -100 gives "-Bk" and 0 gives "A".
    ''' </summary>
    Public Shared Function Number64(ByVal Value As Int32) As String
        Const BaseLen As Int32 = 64
        Dim IsNegative As Boolean = (Value < 0)
        Dim Result As String = ""

        If IsNegative Then Value = -Value

        ' Each pass takes off the lowest digit and prepends it. The loop stops once the rest fits
        ' in a single digit, which is written after the loop.
        While Value >= BaseLen
            Dim Diff As Int32 = Value Mod BaseLen
            Result = Base64Table.Chars(Diff) & Result
            Value = Value \ BaseLen
        End While
        Result = Base64Table.Chars(Value) & Result

        If IsNegative Then Result = "-" & Result
        Return Result
    End Function
#End Region

#Region "Phone(Protected) / Excel(Protected)"
    Public Shared Function PhoneFormat(ByVal Value As String) As String
        Return PhoneFormat(Value, 4, " "c, 3)
    End Function
    ''' <summary>
    ''' Works in two passes: the first cleans punctuation and blanks, and the second writes a prefix
    ''' followed by SepChar and then groups of three. With the defaults, "0471/123456" gives "0471
    ''' 123 456" and "04711234567" gives "0471 123 45 67", avoiding a lone last digit.
    ''' </summary>
    Public Shared Function PhoneFormat(ByVal Value As String, ByVal PrefLen As Integer, ByVal SepChar As Char, ByVal SepLen As Integer) As String
        If Value > "" Then
            Dim Ort As Integer
            Dim Num As Integer
            Dim LastWasDigit As Boolean
            Dim df As Integer

            If SepChar = "" Then SepChar = " "c

            ' A double blank is kept as the marker Chr(255), which the second pass writes back as
            ' one blank that ends the current number. "/", "-" and "." disappear, and ";" becomes
            ' ",".
            Value = Value.Replace("  ", Chr(255))
            Value = Value.Replace("/", "")
            Value = Value.Replace("-", "")
            Value = Value.Replace(".", "")
            Value = Value.Replace(";", ",")

            Dim aStr As String = ""
            ' LastWasDigit is True when the previous character was a digit or "+". A single space
            ' right after one is dropped, so "0471 123456" is read as one run of digits.
            For i As Integer = 0 To Value.Length - 1
                Dim Ch As Char = Value.Substring(i, 1)
                Select Case Ch
                    Case "0"c To "9"c, "+"c
                        aStr &= Ch
                        LastWasDigit = True
                    Case " "c
                        If Not LastWasDigit Then aStr &= Ch
                        LastWasDigit = False
                    Case Else
                        aStr &= Ch
                        LastWasDigit = False
                End Select
            Next
            Value = aStr

            aStr = ""
            LastWasDigit = False
            ' Second-pass state: Ort counts prefix digits up to df, Num counts digits after the
            ' prefix, and df is the prefix length in force.
            df = PrefLen
            For i As Integer = 0 To Value.Length - 1
                Dim Ch As Char = Value.Substring(i, 1)
                Select Case Ch
                    Case "0"c To "9"c, "+"c
                        ' A digit after a non-digit, once a prefix exists, starts a new number.
                        ' Both counters restart and a blank separates the numbers, so the next
                        ' digits get their own prefix.
                        If Not LastWasDigit And Ort > 0 Then
                            Ort = 0
                            Num = 0
                            aStr &= " "
                        End If
                        aStr &= Ch
                        If Ort < df Then
                            Ort += 1
                            ' Only with PrefLen 4 does the first character decide the prefix
                            ' length. A leading "0" keeps four digits; anything else, such as "+",
                            ' uses three, so "+39..." starts with "+39".
                            If Ort = 1 AndAlso PrefLen = 4 Then
                                If Ch = "0" Then
                                    df = PrefLen
                                Else
                                    df = 3
                                End If
                            End If
                            If Ort = df Then
                                aStr &= SepChar
                            End If
                        Else
                            Num += 1
                            ' Every third digit after the prefix closes a group with a blank.
                            If (Num Mod 3) = 0 Then
                                aStr &= " "
                            ElseIf ((Num + 1) Mod 3) = 0 Then
                                'Letzte Nummer 444 333 22 1, keine Vorschau und Ländercode
                                Dim NomFound As Boolean = False
                                ' At the second digit of a group, up to three following characters
                                ' are checked. If exactly two digits come next before a non-digit
                                ' or the end, the group closes now, so the tail reads "45 67"
                                ' rather than "456 7". If one digit or a non-digit comes next, Num
                                ' restarts without a blank. If three digits come next, counting
                                ' simply continues.
                                Dim x As Integer = i + 1
                                If x < Value.Length Then
                                    Dim aChar As String = Value.Substring(x, 1)
                                    If aChar >= "0" AndAlso aChar <= "9" Then
                                        x += 1
                                        If x < Value.Length Then
                                            aChar = Value.Substring(x, 1)
                                            If aChar >= "0" AndAlso aChar <= "9" Then
                                                x += 1
                                                If x < Value.Length Then
                                                    aChar = Value.Substring(x, 1)
                                                    If aChar >= "0" AndAlso aChar <= "9" Then
                                                        NomFound = True
                                                    End If
                                                End If
                                            Else
                                                NomFound = True
                                                Num = 0
                                            End If
                                        Else
                                            NomFound = True
                                            Num = 0
                                        End If
                                    Else
                                        NomFound = True
                                        Num = 0
                                    End If
                                End If

                                If Not NomFound Then
                                    Num = 0
                                    aStr &= " "
                                End If
                            End If
                        End If
                        LastWasDigit = True
                    ' The double-blank marker becomes one blank and ends the current number.
                    Case Chr(255)
                        aStr &= " "
                        LastWasDigit = False
                    ' Other characters, such as letters or commas, are separated from a preceding
                    ' digit by one blank.
                    Case Else
                        If LastWasDigit Then aStr &= " "
                        aStr &= Ch
                        LastWasDigit = False
                End Select
            Next
            ' Collapses doubled blanks, trims the ends and pulls a comma back against the number
            ' before it, so a list reads "a, b".
            aStr = aStr.Replace("  ", " ").Trim
            aStr = aStr.Replace(" ,", ",")
            aStr = aStr.Replace(" .", ".")
            Return aStr
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' Defaults: an apostrophe, a first group of two digits and further groups of three.
    ''' </summary>
    Public Shared Function XlProtected(ByVal Value As String) As String
        Return XlProtected(Value, "'"c, 2, 3)
    End Function
    Public Shared Function XlProtected(ByVal Value As String, ByVal ProtectChar As Char, ByVal FirstSepLen As Integer, ByVal SepLen As Integer) As String
        If Value > "" Then
            ' A leading apostrophe makes Excel keep a cell as text without showing the apostrophe.
            ' Here it goes before values beginning with "+", "-" or "=".
            If Value.StartsWith("+") OrElse Value.StartsWith("-") OrElse Value.StartsWith("=") Then
                Return ProtectChar & Value
            ElseIf Value.StartsWith("0") Then
                If SepLen = 0 Then
                    Return ProtectChar & Value
                End If
                ' HasNonDigit becomes True as soon as any character other than a digit appears
                ' before the trailing blanks. Such values are returned unchanged.
                Dim HasNonDigit As Boolean = False
                For i As Integer = 0 To Value.TrimEnd.Length - 1
                    Dim d As Char = Value.Substring(i, 1)
                    If d < "0"c OrElse d > "9"c Then
                        HasNonDigit = True
                    End If
                Next

                ' Mixed text such as "0471/123" comes back unchanged and without a protect
                ' character.
                If HasNonDigit Then Return Value

                Dim c1 As Integer = 0
                Dim c2 As Integer = 0
                Dim aStr As String
                For i As Integer = 0 To Value.TrimEnd.Length - 1
                    Dim d As Char = Value.Substring(i, 1)
                    aStr &= d
                    ' c1 fills the first group of FirstSepLen digits, then c2 counts the rest in
                    ' groups of SepLen; a FirstSepLen of 0 sends every digit to the SepLen groups.
                    ' Trailing blanks of the input are not copied.
                    If c1 < FirstSepLen Then
                        c1 += 1
                        If c1 Mod FirstSepLen = 0 Then
                            aStr &= " "
                        End If
                    Else
                        c2 += 1
                        If c2 Mod SepLen = 0 Then
                            aStr &= " "
                        End If
                    End If
                Next
                ' TrimEnd removes the blank written after a group that ends the text.
                Return aStr.TrimEnd
            Else
                ' Any other text, including text that starts with a blank, is returned as it is,
                ' as are empty text and Nothing.
                Return Value
            End If
        Else
            Return Value
        End If
    End Function
#End Region
End Class

''' <summary>
''' Inside the expected length, parts are read with Val, which gives 0 for non-digits. New Date
''' throws for an impossible year, month or day, such as month 13.
''' </summary>
Public Class From

#Region "Date From"
    ''' <summary>
    ''' Einlesen eines Datums im Format DD.MM.YYYY (01.02.2013) oder DD-MM-YYYY (01-02-2013)
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Date_DD_MM_YY(ByVal Value As String) As Date
        ' Same parser as Date_DD_MM_YYYY, which already maps two-digit years.
        Return Date_DD_MM_YYYY(Value)
    End Function

    ''' <summary>
    ''' Einlesen eines Datums im Format DD.MM.YYYY (01.02.2013) oder DD-MM-YYYY (01-02-2013)
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Date_DD_MM_YYYY(ByVal Value As String) As Date
        ' Texts shorter than eight characters return Date.MinValue. So "1.2.13" is rejected, while
        ' "01.02.13" is read as day 1, month 2, year 2013.
        If Value > String.Empty AndAlso Value.Length >= 8 Then
            ' Longer text is trimmed and cut to its first ten characters, dropping anything after
            ' the date.
            If Value.Length > 10 AndAlso Value.Trim.Length > 10 Then
                Value = Value.Trim.Substring(0, 10)
            End If
            ' Every supported separator is turned into "."; the parts are day, month and year in
            ' that order.
            Value = Value.Replace(NorlaRix.Time.Dates.DateSeparator, ".").Trim
            Value = Value.Replace("-", ".")
            Value = Value.Replace("_", ".")
            Value = Value.Replace("/", ".")
            Value = Value.Replace("'", ".")
            Dim Parts As String() = Value.Split(CChar("."))
            ' Anything other than exactly three parts returns Date.MinValue.
            If Parts.Length = 3 Then
                Dim Year As Integer = CInt(Val(Parts(2)))
                ' Years below 100 get 2000 added, so "13" means 2013. Years above 9999 return
                ' Date.MinValue instead of reaching New Date.
                If Year < 100 Then
                    Year += 2000
                ElseIf Year > 9999 Then
                    Return Date.MinValue
                End If
                Return New Date(Year, CInt(Val(Parts(1))), CInt(Val(Parts(0))))
            End If
        End If
        Return Date.MinValue
    End Function

    Public Shared Function Date_MM_DD_YYYY(ByVal Value As String) As Date
        ' Reads fixed positions, month first: characters 0–1, 3–4 and 6–9. The separators at
        ' positions 2 and 5 are not checked, so "05/07/2013" and "05-07-2013" both give month 5,
        ' day 7.
        If Not (Value > String.Empty) OrElse Value.Length <> 10 Then
            Return Date.MinValue
        End If

        Dim Year As Integer = CInt(Val(Value.Substring(6, 4)))
        Dim Month As Integer = CInt(Val(Value.Substring(0, 2)))
        Dim Day As Integer = CInt(Val(Value.Substring(3, 2)))
        Return New Date(Year, Month, Day)
    End Function
#End Region

#Region "Date In Text"

    ''' <summary>
    ''' Reads positions 0–3, 5–6 and 8–9, as in "2013-05-07"; the separators are not checked.
    ''' </summary>
    Public Shared Function Date_YYYY_MM_DD(ByVal Value As String) As Date
        If Not (Value > String.Empty) OrElse Value.Length <> 10 Then
            Return Date.MinValue
        End If

        Dim Year As Integer = CInt(Val(Value.Substring(0, 4)))
        Dim Month As Integer = CInt(Val(Value.Substring(5, 2)))
        Dim Day As Integer = CInt(Val(Value.Substring(8, 2)))
        Return New Date(Year, Month, Day)
    End Function

    ''' <summary>
    ''' Eight digits without separators, as in "20130507".
    ''' </summary>
    Public Shared Function Date_YYYYMMDD(ByVal Value As String) As Date
        If Not (Value > String.Empty) OrElse Value.Length <> 8 Then
            Return Date.MinValue
        End If

        Dim Year As Integer = CInt(Val(Value.Substring(0, 4)))
        Dim Month As Integer = CInt(Val(Value.Substring(4, 2)))
        Dim Day As Integer = CInt(Val(Value.Substring(6, 2)))
        Return New Date(Year, Month, Day)
    End Function

    ''' <summary>
    ''' Twelve digits: the date as in Date_YYYYMMDD plus hour and minute, with seconds set to 0.
    ''' </summary>
    Public Shared Function Date_YYYYMMDDHHMM(ByVal Value As String) As Date
        If Not (Value > String.Empty) OrElse Value.Length <> 12 Then
            Return Date.MinValue
        End If

        Dim Year As Integer = CInt(Val(Value.Substring(0, 4)))
        Dim Month As Integer = CInt(Val(Value.Substring(4, 2)))
        Dim Day As Integer = CInt(Val(Value.Substring(6, 2)))
        Dim Hour As Integer = CInt(Val(Value.Substring(8, 2)))
        Dim Minute As Integer = CInt(Val(Value.Substring(10, 2)))

        Return New Date(Year, Month, Day, Hour, Minute, 0)
    End Function

    ''' <summary>
    ''' Two-digit years use a sliding pivot. Values more than ten above the last two digits of the
    ''' current year become 19xx, the rest 20xx. With a current year of 2030 the limit is 40, so
    ''' "400101" gives 2040 and "410101" gives 1941.
    ''' </summary>
    Public Shared Function Date_YYMMDD(ByVal Value As String) As Date
        If Not (Value > String.Empty) OrElse Value.Length <> 6 Then
            Return Date.MinValue
        End If

        Dim Year As Integer = CInt(Val(Value.Substring(0, 2)))
        If Year > Now.Year - 2000 + 10 Then
            Year += 1900
        Else
            Year += 2000
        End If
        Dim Month As Integer = CInt(Val(Value.Substring(2, 2)))
        Dim Day As Integer = CInt(Val(Value.Substring(4, 2)))
        Return New Date(Year, Month, Day)
    End Function

    ''' <summary>
    ''' Same pivot as Date_YYMMDD, but with day first and year last.
    ''' </summary>
    Public Shared Function Date_DDMMYY(ByVal Value As String) As Date
        If Not (Value > String.Empty) OrElse Value.Length <> 6 Then
            Return Date.MinValue
        End If

        Dim Year As Integer = CInt(Val(Value.Substring(4, 2)))
        If Year > Now.Year - 2000 + 10 Then
            Year += 1900
        Else
            Year += 2000
        End If
        Dim Month As Integer = CInt(Val(Value.Substring(2, 2)))
        Dim Day As Integer = CInt(Val(Value.Substring(0, 2)))
        Return New Date(Year, Month, Day)
    End Function

    ''' <summary>
    ''' Positions follow the layout yyyy-MM-ddTHH:mm:ss; characters 4, 7, 10, 13 and 16 are not
    ''' checked.
    ''' </summary>
    Public Shared Function Date_YYYY_MM_DDTHH_MM_SS(ByVal Value As String) As Date
        If Not (Value > "") OrElse Value.Length <> 19 Then
            Return Date.MinValue
        End If

        Dim Year As Integer = CInt(Val(Value.Substring(0, 4)))
        Dim Month As Integer = CInt(Val(Value.Substring(5, 2)))
        Dim Day As Integer = CInt(Val(Value.Substring(8, 2)))
        Dim Hour As Integer = CInt(Val(Value.Substring(11, 2)))
        Dim Minute As Integer = CInt(Val(Value.Substring(14, 2)))
        Dim Second As Integer = CInt(Val(Value.Substring(17, 2)))

        Return New Date(Year, Month, Day, Hour, Minute, Second)
    End Function
#End Region

#Region "Time from"
    ''' <summary>
    ''' On a wrong length the time parsers return Nothing, which for Date is Date.MinValue.
    ''' Otherwise the time is added to Date.MinValue, so the result lies on the first day of year 1,
    ''' and an hour of 24 or more rolls into the following days.
    ''' </summary>
    Public Shared Function Time_HHMMSS(ByVal Value As String) As Date
        If Not (Value > String.Empty) OrElse Value.Length <> 6 Then
            Return Nothing
        End If

        Dim Hour As Integer = CInt(Val(Value.Substring(0, 2)))
        Dim Minute As Integer = CInt(Val(Value.Substring(2, 2)))
        Dim Second As Integer = CInt(Val(Value.Substring(4, 2)))

        ' An unassigned Date starts at Date.MinValue, midnight.
        Dim d As Date
        Return d.AddHours(Hour).AddMinutes(Minute).AddSeconds(Second)
    End Function

    Public Shared Function Time_HHMM(ByVal Value As String) As Date
        If Not (Value > "") OrElse Value.Length <> 4 Then
            Return Nothing
        End If

        Dim Hour As Integer = CInt(Val(Value.Substring(0, 2)))
        Dim Minute As Integer = CInt(Val(Value.Substring(2, 2)))

        Dim d As Date
        Return d.AddHours(Hour).AddMinutes(Minute)
    End Function

    ''' <summary>
    ''' Five characters, as in "12:23"; the separator at position 2 is not checked.
    ''' </summary>
    Public Shared Function Time_HH_MM(ByVal Value As String) As Date
        If Not (Value > "") OrElse Value.Length <> 5 Then
            Return Nothing
        End If

        Dim Hour As Integer = CInt(Val(Value.Substring(0, 2)))
        Dim Minute As Integer = CInt(Val(Value.Substring(3, 2)))

        Dim d As Date
        Return d.AddHours(Hour).AddMinutes(Minute)
    End Function

    ''' <summary>
    ''' Eight characters, as in "12:23:52"; positions 2 and 5 are not checked.
    ''' </summary>
    Public Shared Function Time_HH_MM_SS(ByVal Value As String) As Date
        If Not (Value > "") OrElse Value.Length <> 8 Then
            Return Nothing
        End If

        Dim Hour As Integer = CInt(Val(Value.Substring(0, 2)))
        Dim Minute As Integer = CInt(Val(Value.Substring(3, 2)))
        Dim Second As Integer = CInt(Val(Value.Substring(6, 2)))

        Dim d As Date
        Return d.AddHours(Hour).AddMinutes(Minute).AddSeconds(Second)
    End Function
#End Region

#Region "Number 64"
    ''' <summary>
    ''' Reverses [To].Number64. Each character's index in Base64Table is its digit value, weighted
    ''' by 64 to the power of its distance from the right end, so "Bk" gives 36 × 1 + 1 × 64 = 100.
    ''' Empty text or Nothing gives 0.
    ''' </summary>
    Public Shared Function Number64(ByVal Value As String) As Int32
        Dim Result As Int32 = 0
        Const Base As Int32 = 64
        Dim IsNegativ As Boolean

        If Value > "" Then
            Dim c As Char
            Dim DigitPosition As Int32 = 0
            For i As Integer = Value.Length - 1 To 0 Step -1
                c = Value.Substring(i, 1)
                ' Only a "-" in the first position is read as the sign, and it does not advance
                ' DigitPosition.
                If i = 0 AndAlso c = "-" Then
                    IsNegativ = True
                Else
                    ' IndexOf with a Char compares ordinally, so unlike the string tests in this
                    ' file it tells "a" from "A".
                    Result += [To].Base64Table.IndexOf(c) * Math.Pow(Base, DigitPosition)
                    DigitPosition += 1
                End If
            Next
        End If

        If IsNegativ Then Result = Result * -1
        Return Result
    End Function

#End Region
End Class
