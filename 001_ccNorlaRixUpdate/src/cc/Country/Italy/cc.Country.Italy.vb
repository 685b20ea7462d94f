' Holds Italian tax identifiers as upper-cased strings, cuts them into fixed-position fields,
' checks their final check character and formats them for display. CodiceFiscale treats a
' 16-character code as groups of 3, 3, 5, 4 and 1 characters. PartitaIva first strips an optional
' two-letter prefix, then reads the remaining 11 digits as groups of 7, 3 and 1. In both classes
' the part properties read through the main property, whose setter turns Nothing or empty input
' into String.Empty. As a result, short or missing values give String.Empty rather than an
' exception, and Formatted simply delegates to ToString.
Namespace cc.Country.Italy

    Public Class CodiceFiscale
        ''' <summary>
        ''' Backing field; after the parameterless constructor it stays Nothing until the property
        ''' is set, and the getter hides that by returning String.Empty.
        ''' </summary>
        Private mCodiceFiscale As String

        Public Sub New()
            ' NOP
        End Sub


        ''' <summary>
        ''' Assigns through the property so the same upper-casing and empty handling apply as for
        ''' later assignments.
        ''' </summary>
        Public Sub New(CodiceFiscale As String)
            Me.CodiceFiscale = CodiceFiscale
        End Sub


        ''' <summary>Return the full Codice Fiscale code</summary>
        Public Property CodiceFiscale As String
            Get
                ' A Nothing string compares equal to "" in VB, so this also covers the unset field
                ' and callers never receive Nothing.
                If mCodiceFiscale = "" Then Return String.Empty
                Return mCodiceFiscale
            End Get
            Set(value As String)
                ' Nothing and "" both fail this test and are stored as String.Empty; anything else
                ' is upper-cased, so the letter tables in Validate, which list only capitals, can
                ' match it.
                If value > "" Then
                    mCodiceFiscale = value.ToUpper()
                Else
                    mCodiceFiscale = String.Empty
                End If
            End Set
        End Property

        ''' <summary>Return the 3 characters of second name</summary>
        Public ReadOnly Property SecondNamePart As String
            Get
                ' Each part property checks that the string reaches the end of its slice before
                ' calling Substring, which would otherwise throw; here at least 3 characters are
                ' needed, and inputs longer than 16 still yield slices.
                If CodiceFiscale.Length > 2 Then Return CodiceFiscale.Substring(0, 3)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the 3 characters of first name</summary>
        Public ReadOnly Property FirstNamePart As String
            Get
                If CodiceFiscale.Length > 5 Then Return CodiceFiscale.Substring(3, 3)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the 5 characters of date and gender</summary>
        Public ReadOnly Property DatePart As String
            Get
                ' Takes the characters at indexes 6 to 10, so 11 characters is the shortest input
                ' that returns a value.
                If CodiceFiscale.Length > 10 Then Return CodiceFiscale.Substring(6, 5)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the 4 letter of municipality code</summary>
        Public ReadOnly Property MunicipalityPart As String
            Get
                If CodiceFiscale.Length > 14 Then Return CodiceFiscale.Substring(11, 4)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the last letter of check digit</summary>
        Public ReadOnly Property CheckDigit As String
            Get
                ' Index 15 is the 16th character, the same one Validate compares against its
                ' computed letter.
                If CodiceFiscale.Length > 15 Then Return CodiceFiscale.Substring(15, 1)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return true is Codice Fiscale is not specified (is empty)</summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                ' True for both an unset and an empty code, because the getter maps both to
                ' String.Empty.
                Return CodiceFiscale = ""
            End Get
        End Property


        ' --- VALIDITY TEST
        Public Function Validate() As Boolean
            Dim oddValue As Short   ' value of the char at odd pos
            Dim evenValue As Short  ' value of the char at even pos
            Dim evenSum As Short    ' sum of char values at even pos
            Dim oddSum As Short     ' sum of char values at odd pos
            ' Only a code of exactly 16 characters is checked; any other length, including empty,
            ' returns False without computing any sums.
            If (CodiceFiscale.Length = 16) Then
                ' CALCULATE EVEN AND ODD POS SUM
                Dim code As String = CodiceFiscale
                Dim I As Short
                Dim totalSum As Short
                Dim checkLetter As String
                ' Declared with bounds 0 to 26; slot 0 stays unused because the lookup index below
                ' is shifted up by one.
                Dim checkLetterMap(26) As String
                checkLetterMap(1) = "A"
                checkLetterMap(2) = "B"
                checkLetterMap(3) = "C"
                checkLetterMap(4) = "D"
                checkLetterMap(5) = "E"
                checkLetterMap(6) = "F"
                checkLetterMap(7) = "G"
                checkLetterMap(8) = "H"
                checkLetterMap(9) = "I"
                checkLetterMap(10) = "J"
                checkLetterMap(11) = "K"
                checkLetterMap(12) = "L"
                checkLetterMap(13) = "M"
                checkLetterMap(14) = "N"
                checkLetterMap(15) = "O"
                checkLetterMap(16) = "P"
                checkLetterMap(17) = "Q"
                checkLetterMap(18) = "R"
                checkLetterMap(19) = "S"
                checkLetterMap(20) = "T"
                checkLetterMap(21) = "U"
                checkLetterMap(22) = "V"
                checkLetterMap(23) = "W"
                checkLetterMap(24) = "X"
                checkLetterMap(25) = "Y"
                checkLetterMap(26) = "Z"
                ' start char from pos 1 and step by 2 (odd elements)
                For I = 1 To 13 Step 2
                    Select Case (code.Substring(I, 1))
                        Case "A"
                            oddValue = 0
                        Case "B"
                            oddValue = 1
                        Case "C"
                            oddValue = 2
                        Case "D"
                            oddValue = 3
                        Case "E"
                            oddValue = 4
                        Case "F"
                            oddValue = 5
                        Case "G"
                            oddValue = 6
                        Case "H"
                            oddValue = 7
                        Case "I"
                            oddValue = 8
                        Case "J"
                            oddValue = 9
                        Case "K"
                            oddValue = 10
                        Case "L"
                            oddValue = 11
                        Case "M"
                            oddValue = 12
                        Case "N"
                            oddValue = 13
                        Case "O"
                            oddValue = 14
                        Case "P"
                            oddValue = 15
                        Case "Q"
                            oddValue = 16
                        Case "R"
                            oddValue = 17
                        Case "S"
                            oddValue = 18
                        Case "T"
                            oddValue = 19
                        Case "U"
                            oddValue = 20
                        Case "V"
                            oddValue = 21
                        Case "W"
                            oddValue = 22
                        Case "X"
                            oddValue = 23
                        Case "Y"
                            oddValue = 24
                        Case "Z"
                            oddValue = 25
                        Case "0"
                            oddValue = 0
                        Case "1"
                            oddValue = 1
                        Case "2"
                            oddValue = 2
                        Case "3"
                            oddValue = 3
                        Case "4"
                            oddValue = 4
                        Case "5"
                            oddValue = 5
                        Case "6"
                            oddValue = 6
                        Case "7"
                            oddValue = 7
                        Case "8"
                            oddValue = 8
                        Case "9"
                            oddValue = 9
                    End Select
                    ' The sums stay small, at most 7 × 25 here and 8 × 25 in the next loop, so the
                    ' Short accumulators can't overflow.
                    oddSum += oddValue
                Next
                ' start char from pos 0 and step by 2 (even elements)
                For I = 0 To 14 Step 2
                    Select Case (code.Substring(I, 1))
                        Case "0"
                            evenValue = 1
                        Case "1"
                            evenValue = 0
                        Case "2"
                            evenValue = 5
                        Case "3"
                            evenValue = 7
                        Case "4"
                            evenValue = 9
                        Case "5"
                            evenValue = 13
                        Case "6"
                            evenValue = 15
                        Case "7"
                            evenValue = 17
                        Case "8"
                            evenValue = 19
                        Case "9"
                            evenValue = 21
                        Case "A"
                            evenValue = 1
                        Case "B"
                            evenValue = 0
                        Case "C"
                            evenValue = 5
                        Case "D"
                            evenValue = 7
                        Case "E"
                            evenValue = 9
                        Case "F"
                            evenValue = 13
                        Case "G"
                            evenValue = 15
                        Case "H"
                            evenValue = 17
                        Case "I"
                            evenValue = 19
                        Case "J"
                            evenValue = 21
                        Case "K"
                            evenValue = 2
                        Case "L"
                            evenValue = 4
                        Case "M"
                            evenValue = 18
                        Case "N"
                            evenValue = 20
                        Case "O"
                            evenValue = 11
                        Case "P"
                            evenValue = 3
                        Case "Q"
                            evenValue = 6
                        Case "R"
                            evenValue = 8
                        Case "S"
                            evenValue = 12
                        Case "T"
                            evenValue = 14
                        Case "U"
                            evenValue = 16
                        Case "V"
                            evenValue = 10
                        Case "W"
                            evenValue = 22
                        Case "X"
                            evenValue = 25
                        Case "Y"
                            evenValue = 24
                        Case "Z"
                            evenValue = 23
                    End Select
                    evenSum += evenValue
                Next
                totalSum = CShort(oddSum + evenSum)
                ' Mod 26 gives 0 to 25, and the +1 maps that onto slots 1 to 26; for example, a
                ' total of 53 gives 53 Mod 26 = 1, index 2, letter B.
                checkLetter = checkLetterMap(totalSum Mod 26 + 1)
                ' Compares the computed letter with the last character; a mismatch falls through
                ' to the final Return False.
                If checkLetter = UCase(Right(code, 1)) Then Return True
            End If
            Return False
        End Function

        ''' <summary>Return the full Codice Fiscale like ToString()</summary>
        Public Function Formatted() As String
            Return ToString()
        End Function

        ''' <summary>Format the full CodiceFiscale number for display [nnn nnn nnnnn nnnn n]</summary>
        Public Overrides Function ToString() As String
            ' Requires exactly 16 characters, unlike the part properties, and groups them
            ' 3-3-5-4-1 with the same offsets the part properties use.
            If CodiceFiscale.Length = 16 Then
                Dim Cod As String = CodiceFiscale
                Return Cod.Substring(0, 3) + " " + Cod.Substring(3, 3) + " " + Cod.Substring(6, 5) + " " + Cod.Substring(11, 4) + " " + Cod.Substring(15, 1)
            End If
            Return String.Empty
        End Function


    End Class

    Public Class PartitaIva
        Private mPartitaIva As String

        Public Sub New()
            ' The field is set here, and the setter turns Nothing into String.Empty, so after
            ' either constructor IsPrivate and CountyCode can read mPartitaIva directly.
            PartitaIva = String.Empty
        End Sub


        Public Sub New(PartitaIva As String)
            Me.PartitaIva = PartitaIva
        End Sub


        Public Property PartitaIva As String
            Get
                If mPartitaIva = "" Then Return String.Empty
                Return mPartitaIva
            End Get
            Set(value As String)
                If value > "" Then
                    mPartitaIva = value.ToUpper()
                Else
                    mPartitaIva = String.Empty
                End If
            End Set
        End Property

        ''' <summary>Return the country code</summary>
        Public ReadOnly Property CountyCode As String
            Get
                If Not IsEmpty Then
                    ' A prefix is recognised only when both of the first two characters sort after
                    ' "9", so a purely numeric value has no country code, while "IT01234567890"
                    ' yields "IT".
                    If mPartitaIva.Length > 1 AndAlso (mPartitaIva.Substring(0, 1) > "9" And mPartitaIva.Substring(1, 1) > "9") Then Return mPartitaIva.Substring(0, 2)
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the full numeric part of Partita Iva removing the country code if present.</summary>
        Public ReadOnly Property NumberPart As String
            Get
                ' Uses the same two-character test as CountyCode; when it holds, the prefix is
                ' dropped, so "IT" followed by 11 digits and the bare 11 digits give the same
                ' NumberPart.
                If Not IsEmpty Then Return If(PartitaIva.Length > 1 AndAlso (PartitaIva.Substring(0, 1) > "9" And PartitaIva.Substring(1, 1) > "9"), PartitaIva.Substring(2), PartitaIva)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the 7 digit member code of Partita Iva numeric part</summary>
        Public ReadOnly Property MemberPart As String
            Get
                ' Takes characters 0 to 6 of the number part; a shorter number part yields
                ' String.Empty.
                If NumberPart.Length > 6 Then Return NumberPart.Substring(0, 7)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the 3 digit zone code of Partita Iva</summary>
        Public ReadOnly Property ZonePart As String
            Get
                If NumberPart.Length > 9 Then Return NumberPart.Substring(7, 3)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Return the control digit </summary>
        Public ReadOnly Property CheckDigit As String
            Get
                ' Unlike the other part properties, this requires the number part to be exactly 11
                ' characters.
                If NumberPart.Length = 11 Then Return NumberPart.Substring(10, 1)
                Return String.Empty
            End Get
        End Property

        ''' <summary>Check if is a private proprietorship number</summary>
        Public ReadOnly Property IsPrivate As Boolean
            Get
                ' Matching is case-insensitive because the value is lower-cased here before
                ' comparing, whatever case the setter stored.
                Return mPartitaIva.ToLower().StartsWith("privat")
            End Get
        End Property

        ''' <summary>Check if no Partita Iva number is present</summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return mPartitaIva = ""
            End Get
        End Property

        ''' <summary>Validate the control digit (work for Italian VAT numbers only)</summary>
        Public Function Validate() As Boolean
            Dim Valid As Boolean = False
            Dim numberCode As String = NumberPart
            Dim sum As Short = 0
            ' Checks only 11-character number parts that have no prefix or an "IT" prefix; And
            ' evaluates both sides, so CountyCode is computed even when the length test fails.
            If numberCode.Length = 11 And (CountyCode = "" OrElse CountyCode = "IT") Then
                Dim checkNumber As Short
                ' Digits at indexes 0, 2, 4, 6 and 8 are added as they are; Val turns a non-digit
                ' character into 0.
                For I As Short = 0 To 9 Step 2
                    sum = CShort(sum + Val(numberCode.Substring(I, 1)))
                Next
                For I As Short = 1 To 9 Step 2
                    ' Digits at indexes 1 to 9 are doubled and the two decimal digits of the
                    ' result are added: 7 gives 14, which contributes 1 + 4 = 5.
                    Dim v As Short = CShort(Val(numberCode.Substring(I, 1)) * 2)
                    sum = sum + (v \ 10 + v Mod 10)
                Next
                checkNumber = CShort(Val(numberCode.Substring(10, 1)))
                ' The check digit must bring the sum to a multiple of 10: a sum of 43 needs 10 - 3
                ' = 7, while a sum ending in 0 needs 0, because 10 - 0 would be 10.
                If sum Mod 10 = 0 And checkNumber = 0 Then
                    Valid = True
                ElseIf (10 - (sum Mod 10) = checkNumber) Then
                    Valid = True
                End If
            End If
            Return Valid
        End Function

        ''' <summary>Return the full Partita Iva like ToString()</summary>
        Public Function Formatted() As String
            Return ToString()
        End Function


        ''' <summary>Format the full Partita Iva numeric part for display [n nnn nnn nnn n]</summary>
        Public Function FormattedNumber() As String
            Dim Cod As String = NumberPart
            ' Groups the 11-digit number part 1-3-3-3-1, without any country prefix.
            If Cod.Length = 11 Then Return Cod.Substring(0, 1) + " " + Cod.Substring(1, 3) + " " + Cod.Substring(4, 3) + " " + Cod.Substring(7, 3) + " " + Cod.Substring(10, 1)
            Return String.Empty
        End Function


        ''' <summary>Return the full Partita Iva number formatted for display</summary>
        Public Overrides Function ToString() As String
            Dim Cod As String = FormattedNumber()
            ' The prefix is added only when the number part could be formatted, so a value that
            ' isn't 11 characters long gives String.Empty even when it has a country code.
            If Cod > "" And CountyCode > "" Then Cod = CountyCode + " " + Cod
            Return Cod
        End Function

    End Class


End Namespace
