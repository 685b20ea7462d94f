' Holds an Italian bank account code as separate parts (country code, check digits, CIN, ABI, CAB
' and account number) and rebuilds the joined string from them. FromString splits input into the
' parts through their setters. Each setter normalizes its part, writes the joined string back to a
' bound DataBox field via SetBox and to a bound DataRow column via DoChanged, then raises Changed.
' Validate recomputes the CIN from ABI, CAB and CC with position-weighted tables and, for country
' code IT, recomputes the two check digits from a mod-97 remainder found by long division on
' strings. Option Compare Text makes the =, < and > string comparisons here case-insensitive.
Option Compare Text

Imports System.ComponentModel

Namespace Country.Italy

    Public Class IBAN

        ''' <summary>
        ''' Optional DataBox target, set only by the DataBox constructor; while it is not Nothing,
        ''' every part setter writes ToString into its FieldName field.
        ''' </summary>
        Private Box As NorlaRix.Data.DataBox
        Private FieldName As String
        Private mCountryCode As String
        Private mCountryDigits As String
        Private mCIN As String
        Private mABI As String
        Private mCAB As String
        Private mCC As String = String.Empty
        ''' <summary>
        ''' Modulus for the check-digit arithmetic; only Validate assigns it (97), so CalcolaIBAN
        ''' and CheckIBAN rely on it being set first, as Validate does before reaching them.
        ''' </summary>
        Private Divisore As Integer

        Public Sub New()

        End Sub

        Public Sub New(ByVal IBAN As String)

            FromString(IBAN)

        End Sub

        ''' <summary>
        ''' FromString runs before Box is assigned, so parsing the field's current text does not
        ''' write back into it; only later setter calls update the field.
        ''' </summary>
        Public Sub New(ByVal Box As NorlaRix.Data.DataBox, ByVal FieldName As String)

            FromString(Box.TextValue(FieldName))
            Me.Box = Box
            Me.FieldName = FieldName

        End Sub

        Private Sub SetBox()

            If Not Box Is Nothing Then
                Box.TextValue(FieldName) = ToString()
            End If

        End Sub

        ''' <summary>
        ''' Writes the backing fields directly rather than through the setters, so clearing neither
        ''' writes back nor raises Changed.
        ''' </summary>
        Friend Sub Clear()

            mCountryCode = ""
            mCountryDigits = ""
            mCIN = ""
            mABI = ""
            mCAB = ""
            mCC = ""

        End Sub


        ''' <summary>
        ''' Only a 27-character value starting with IT, or with the four spaces the BBAN setter puts
        ''' before a BBAN, is split into parts; anything else is kept whole in CC. Each part goes
        ''' through its setter, so one call writes back and raises Changed several times. The
        ''' earlier of these happen with only some parts filled.
        ''' </summary>
        Public Sub FromString(ByVal Value As String)

            Clear()

            ' Nothing is treated as empty, which falls through to the final Else and leaves every
            ' part empty.
            If Value Is Nothing Then Value = String.Empty
            ' Spaces are stripped so grouped text such as ToFormat's output parses back, except
            ' when the value starts with a space, which keeps the four-space BBAN prefix intact.
            If Not Value.StartsWith(" ") Then
                Value = Value.Replace(" ", "")
            End If
            Dim app As String = Value.ToUpper

            ' A full code is 2 country letters, 2 check digits, 1 CIN, 5 ABI, 5 CAB and 12 account
            ' characters, 27 in all; the parts are cut off from the right end.
            If app.Length = 27 AndAlso (app.StartsWith("IT") OrElse app.StartsWith("    ")) Then

                ' With the length fixed at 27, the successive cuts leave 15, 10, 5, 4 and finally
                ' 2 characters, so the last two reach CountryCode through the Else at the deepest
                ' level.
                CC = Right(app, 12)
                app = app.Substring(0, app.Length - 12)

                If app.Length > 5 Then

                    CAB = Right(app, 5)
                    app = app.Substring(0, app.Length - 5)

                    If app.Length > 5 Then

                        ABI = Right(app, 5)
                        app = app.Substring(0, app.Length - 5)

                        If app.Length > 1 Then

                            CIN = Right(app, 1)
                            app = app.Substring(0, app.Length - 1)

                            If app.Length > 2 Then

                                ' CountryDigits is set before CountryCode; if SetBox or DoChanged
                                ' call ToString in between, the CountryCode getter may store IT,
                                ' which the CountryCode assignment that follows overwrites.
                                CountryDigits = Right(app, 2)
                                app = app.Substring(0, app.Length - 2)

                                If app.Length > 2 Then

                                    CountryCode = Right(app, 2)
                                    app = app.Substring(0, app.Length - 2)

                                Else

                                    CountryCode = app
                                    app = ""

                                End If

                            Else

                                CountryDigits = app
                                app = ""

                            End If

                        Else

                            CIN = app
                            app = ""

                        End If

                    Else

                        ABI = app
                        app = ""

                    End If

                Else

                    CAB = app
                    app = ""

                End If

            Else

                Me.CC = app

            End If

        End Sub


        Public Overrides Function ToString() As String

            ' Parts are joined in IBAN order; with only CC set the result is CC alone. Reading
            ' CountryCode here can store IT as a side effect when check digits are present.
            Return (CountryCode & CountryDigits & CIN & ABI & CAB & CC).Trim

        End Function


        Public Property BBAN() As String
            Get
                ' When CIN or CC is missing only ABI and CAB are returned, e.g. ABI 05428 and CAB
                ' 11101 with no CC give 0542811101.
                If CIN = "" OrElse CC = "" Then ' Supporta BBAN non corretto 
                    Return ABI & CAB
                Else
                    Return CIN & ABI & CAB & CC
                End If
            End Get
            Set(ByVal Value As String)
                ' The four leading spaces stand for the country code and check digits and stop the
                ' space removal in FromString, so a 23-character BBAN is split into CIN, ABI, CAB and
                ' CC, with the country code and check digits left empty.
                FromString("    " & Value)
            End Set
        End Property


        <Meta.ShortDescription("Italian IBAN"), Meta.DescriptionResID(-2883)> _
        Public ReadOnly Property IsItalian() As Boolean
            Get
                ' Also true for a code with no country code but a non-empty ABI, such as one set
                ' through the BBAN setter; ABI > "" only tests for non-empty text.
                Return CountryCode = "IT" OrElse (CountryCode = "" AndAlso ABI > "")
            End Get
        End Property


        <Meta.ShortDescription("Has IBAN"), Meta.DescriptionResID(-2884)> _
        Public ReadOnly Property IsIBAN() As Boolean
            Get
                ' True when check digits are present; the BBAN setter leaves them empty, so a
                ' value set that way does not count as an IBAN.
                Return CountryDigits > ""
            End Get
        End Property

        <Meta.ShortDescription("has BBAN"), Meta.DescriptionResID(-2884)> _
        Public ReadOnly Property IsBBAN() As Boolean
            Get
                ' True when a CIN is present; a plain account number kept whole in CC has none.
                Return CIN > ""
            End Get
        End Property

        <Meta.Browsable(False), Meta.ShortDescription("Sigla Paese"), Meta.DescriptionResID(-2885)> _
        Public Property CountryCode() As String
            Get
                ' The getter writes as well as reads: with check digits but no code it stores IT,
                ' so later reads and IsEmpty see IT in the backing field.
                If mCountryCode = "" And mCountryDigits > "" Then mCountryCode = "IT"
                Return mCountryCode
            End Get
            Set(ByVal Value As String)
                ' Upper-cases and trims, keeps the first two characters of a longer incoming
                ' value, then writes back and raises Changed; the CountryDigits, CIN, ABI and CAB
                ' setters follow the same pattern with their own length limits.
                If Value > "" Then Value = Value.ToUpper
                mCountryCode = Value
                If Value > "" Then
                    mCountryCode = Value.Trim
                    If Value.Length > 2 Then mCountryCode = Value.Substring(0, 2)
                End If
                SetBox()
                DoChanged(New EventArgs)
            End Set
        End Property

        <Meta.Browsable(False), Meta.ShortDescription("Carattere di Controllo"), Meta.DescriptionResID(-2891)> _
        Public Property CountryDigits() As String
            Get
                Return mCountryDigits
            End Get
            Set(ByVal Value As String)
                mCountryDigits = Value
                If Value > "" Then
                    mCountryDigits = Value.Trim.ToUpper
                    If Value.Length > 2 Then mCountryDigits = Value.Substring(0, 2)
                End If
                SetBox()
                DoChanged(New EventArgs)
            End Set
        End Property

        <Meta.Browsable(False), Meta.ShortDescription("CIN"), Meta.DescriptionResID(-2886)> _
        Public Property CIN() As String
            Get
                Return mCIN
            End Get
            Set(ByVal Value As String)
                mCIN = Value
                If Value > "" Then
                    mCIN = Value.Trim.ToUpper
                    If Value.Length > 1 Then mCIN = Value.Substring(0, 1)
                End If
                SetBox()
                DoChanged(New EventArgs)
            End Set
        End Property

        <Meta.Browsable(False), Meta.ShortDescription("ABI (Istituto di Credito)"), Meta.DescriptionResID(-2887)> _
        Public Property ABI() As String
            Get
                Return mABI
            End Get
            Set(ByVal Value As String)
                mABI = Value
                If Value > "" Then
                    ' Short codes are zero-padded on the left, e.g. 5428 becomes 05428; longer
                    ' incoming values keep their first five characters.
                    mABI = Value.Trim.PadLeft(5, "0"c)
                    If Value.Length > 5 Then mABI = Value.Substring(0, 5)
                End If
                SetBox()
                DoChanged(New EventArgs)
            End Set
        End Property

        <Meta.Browsable(False), Meta.ShortDescription("CAB (Sportello)"), Meta.DescriptionResID(-2888)> _
        Public Property CAB() As String
            Get
                Return mCAB
            End Get
            Set(ByVal Value As String)
                mCAB = Value
                If Value > "" Then
                    ' Same padding and five-character cap as ABI, e.g. 1101 becomes 01101.
                    mCAB = Value.Trim.PadLeft(5, "0"c)
                    If Value.Length > 5 Then mCAB = Value.Substring(0, 5)
                End If
                SetBox()
                DoChanged(New EventArgs)
            End Set
        End Property

        <Meta.Browsable(False), Meta.ShortDescription("C/C"), Meta.DescriptionResID(-2889)> _
        Public Property CC() As String
            Get
                Return mCC
            End Get
            Set(ByVal Value As String)
                mCC = Value
                If Value > "" Then
                    ' Only trimmed, with no padding or length cap, so any text FromString does not
                    ' split lands here whole apart from spaces and case.
                    mCC = Value.Trim
                End If
                SetBox()
                DoChanged(New EventArgs)
            End Set
        End Property

        <Meta.ShortDescription("Controllo validita"), Meta.DescriptionResID(-2893)> _
        Public ReadOnly Property Validate() As Boolean
            Get
                ' Must be set before CalcolaCheckIBAN, which divides by it.
                Divisore = 97
                Dim result As Boolean

                ' CalcolaCin reassigns ABI, CAB and CC through their setters, so validating writes
                ' back to the bound box or row and raises Changed three times.
                Dim calcCin As String = CalcolaCin()
                ' A stored CIN that differs from the recomputed one fails at once; if CalcolaCin
                ' meets an unlisted character it returns empty text, which matches only an empty
                ' CIN.
                If CIN <> calcCin Then
                    result = False
                ElseIf Not IsIBAN AndAlso Not CC.StartsWith("IT") Then
                    result = True
                Else
                    ' Any other country code leaves result at its default False, as does a
                    ' check-digit mismatch.
                    If CountryCode = "IT" Then
                        calcCin = CalcolaCheckIBAN()
                        If calcCin = CountryDigits Then
                            result = True
                        End If
                    End If
                End If
                Return result

            End Get
        End Property

        Private Function CalcolaCheckIBAN() As String
            ' calcola le cifre di controllo dato un IBAN

            Dim appIBAN As String
            Dim ckIBAN As String

            ' estrae il codice IBAN
            appIBAN = CalcolaIBAN()

            ' estrae solo i 2 caratteri di controllo
            ckIBAN = Mid(appIBAN, 3, 2)

            ' Characters 3 and 4 of the rebuilt code are its check digits, e.g. IT61X... gives 61.
            Return ckIBAN

        End Function

        ''' <summary>
        ''' Rebuilds a full code from CountryCode and BBAN with freshly computed check digits; the
        ''' stored CountryDigits are not read.
        ''' </summary>
        Private Function CalcolaIBAN() As String
            ' dato un BBAN calcola un IBAN

            Dim pcodiban As String
            Dim appNewIBAN As String
            Dim pNazione As String
            Dim NewIBAN As String
            ' checkDigit first holds the remainder, then Divisore + 1 minus it; with 97 a
            ' remainder from 0 to 96 gives 98 down to 2, and Format pads single digits, so a
            ' remainder of 91 yields 07.
            Dim checkDigit As Integer

            ' prende il codice paese e lo salva
            pNazione = CountryCode
            ' prende il BBAN e normalizza
            pcodiban = BBAN
            appNewIBAN = pcodiban
            pcodiban = NormalizzaIBAN(appNewIBAN)

            ' costruisce le prime 4 posti dell'IBAN
            appNewIBAN = pNazione & "00" & pcodiban

            ' e le sposta in parte sinistra
            appNewIBAN = Mid(appNewIBAN, 5) & Left(appNewIBAN, 4)

            ' converte le stringa in formato alfanumerico in numerico
            Dim appcodiban1 As String = AlfaToNumber(appNewIBAN)

            ' effettua la divisione per 97
            checkDigit = CInt(DivisioneIntera(appcodiban1, CStr(Divisore))(1))

            ' calcola la differenza a 98
            checkDigit = Divisore + 1 - checkDigit

            ' crea il nuovo IBAN
            NewIBAN = pNazione & Format(checkDigit, "00") & pcodiban

            Return NewIBAN

        End Function

        ''' <summary>
        ''' Checks a whole code by the mod-97 rule, passing when the remainder is 1; with no
        ''' argument it builds the code from the parts, and an empty result returns False.
        ''' </summary>
        Private Function CheckIBAN(Optional ByVal pIBAN As String = "") As Boolean
            ' verifica la correttezza di un IBAN
            ' se non passato, cerca di validare il BBAN impostato

            Dim ibanApp As String
            Dim pcodiban As String
            Dim appIBAN As String = ""

            If pIBAN <> "" Then
                pcodiban = pIBAN
            Else
                pcodiban = ""

                If BBAN <> "" Then
                    pcodiban = BBAN
                End If
                ' appIBAN stays empty, so this branch runs whenever all four parts are non-empty
                ' and puts the recomputed CIN in place of the stored one.
                If appIBAN = "" And CIN <> "" And ABI <> "" And CAB <> "" And CC <> "" Then
                    pcodiban = CalcolaCin() & ABI & CAB & CC
                End If
                If pcodiban = "" Then
                    CheckIBAN = False
                    Exit Function
                End If
            End If


            ' normalizza il codice
            pcodiban = NormalizzaIBAN(pcodiban)

            ' verifica la lunghezza del codice
            If Not CheckLength(pcodiban) Then
                CheckIBAN = False
                Exit Function
            End If

            ' sposta le lettere a destra skippando il checkdigit e portando in fondo
            ' converte la lettere in numeri secondo una tabella
            ibanApp = Mid(pcodiban, 5) & Left(pcodiban, 4)

            ' effettua la divisione per 97 
            CheckIBAN = (CInt(DivisioneIntera(AlfaToNumber(ibanApp), CStr(Divisore))(1)) = 1)

        End Function


        Private Function CheckLength(ByVal pCodice As String) As Boolean

            Dim rtnValue As Boolean = True
            Return rtnValue

        End Function

        ''' <summary>
        ''' Replaces each letter by its alphabet position plus 9 (A gives 10, Z gives 35) and copies
        ''' other characters, e.g. IT00 becomes 182900.
        ''' </summary>
        Private Function AlfaToNumber(ByVal pCodice As String) As String
            ' conversione fra alfanumerico e numerico

            Dim k As Integer
            Dim appNumero As Integer
            Dim appCarattere As String = ""
            Dim newIBAN As String = ""

            For k = 1 To Len(pCodice)
                appCarattere = Mid(pCodice, k, 1)
                ' CompareMethod.Text lets lower-case letters match as well.
                appNumero = InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", appCarattere, CompareMethod.Text)
                If appNumero <> 0 Then
                    ' + binds tighter than &, so the sum is computed before being appended as
                    ' text.
                    newIBAN = newIBAN & appNumero + 9     ' si inizia da 10 
                Else
                    newIBAN = newIBAN & appCarattere
                End If
            Next k

            Return newIBAN

        End Function


        ''' <summary>
        ''' Long division on decimal strings: each digit is appended to the running remainder, the
        ''' divisor is subtracted while it fits, and the count becomes the next quotient digit.
        ''' Returns quotient at index 0 and remainder at index 1; the dividend must hold digits
        ''' only, as AlfaToNumber output does.
        ''' </summary>
        Private Function DivisioneIntera(ByVal pDividendo As String, ByVal pDivisore As String) As String()
            ' effettua la divisione intera in grado di gestire anche numeri molto grandi

            Dim appk As Integer
            Dim count As Integer
            ' The remainder stays below the divisor, so with 97 it never exceeds three digits and
            ' the Double arithmetic stays exact.
            Dim totale As Double
            Dim quoziente As String = ""
            Dim cifra As String
            Dim controllo As Double
            Dim resto As String = ""

            Dim rtnValue(1) As String

            totale = CType(pDivisore, Double)

            resto = ""
            appk = 0

            ' dividendo
            quoziente = ""
            ' Example 1234 / 97: running values 1, 12, 123 (leaves 26) and 264 (leaves 70) give
            ' quotient digits 0, 0, 1, 2, so quotient 12 and remainder 70.
            For appk = 1 To Len(pDividendo)
                cifra = Mid(pDividendo, appk, 1)
                resto = resto & cifra

                controllo = CType(resto, Double)
                count = 0
                While controllo >= totale
                    ' A zero divisor skips the subtraction, so every quotient digit is 0 and the
                    ' remainder grows to the whole dividend instead of looping forever.
                    If totale = 0 Then Exit While
                    controllo = controllo - totale
                    count = count + 1
                End While
                quoziente = quoziente & Format(count, "0")
                resto = Format(controllo, "0")
            Next appk

            ' restituisce resto e divisione intera
            rtnValue(1) = resto
            rtnValue(0) = quoziente

            ' Leading zeros are stripped but one digit is kept, so 0012 becomes 12 and 000 becomes
            ' 0.
            While Left(rtnValue(0), 1) = "0" And Len(rtnValue(0)) > 1
                rtnValue(0) = Mid(rtnValue(0), 2)
            End While

            ' Only an empty dividend reaches this, giving quotient 0.
            If rtnValue(0) = "" Then rtnValue(0) = "0"

            Return rtnValue

        End Function


        ''' <summary>
        ''' Computes the CIN letter from the first 22 characters of ABI, CAB and CC: each character
        ''' is mapped to an index, odd positions add its CAT2 entry and even positions its CAT1
        ''' entry, and the sum modulo 26 picks a letter.
        ''' </summary>
        Private Function CalcolaCin() As String


            ' CAT1 maps each index to itself.
            Dim CAT1() As String = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28}
            Dim CAT2() As String = {1, 0, 5, 7, 9, 13, 15, 17, 19, 21, 2, 4, 18, 20, 11, 3, 6, 8, 12, 14, 16, 10, 22, 25, 24, 23, 27, 28, 26}

            ' These self-assignments pass each part through its setter again, re-padding ABI and
            ' CAB and trimming CC, which also writes back and raises Changed.
            ABI = ABI
            CAB = CAB
            CC = CC

            Dim appStringaInput As String
            appStringaInput = UCase(ABI.Trim & CAB.Trim & CC)

            Dim appc1 As Integer = 0
            Dim appIdx As Integer
            Dim appCar As String
            Dim Count As Integer

            For count = 1 To 22
                ' Past the end of a shorter input Mid returns empty text, which InStr matches at
                ' position 1, so missing characters count like the digit 0.
                appCar = Mid(appStringaInput, count, 1)
                ' Digits map to 0 to 9 and letters to 0 to 25, so a digit and a letter can share
                ' an index; -, . and space map to 26, 27 and 28.
                appIdx = InStr(1, "0123456789", appCar, CompareMethod.Text)
                If appIdx = 0 Then
                    appIdx = InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ-. ", appCar, CompareMethod.Text)
                End If
                ' Any other character aborts with an empty CIN.
                If appIdx = 0 Then CalcolaCin = "" : Exit Function
                appIdx = appIdx - 1
                If (count Mod 2) = 1 Then
                    appc1 = appc1 + CType(CAT2(appIdx), Integer)      ' estrae valore per dispari
                Else
                    appc1 = appc1 + CType(CAT1(appIdx), Integer)      ' estrae valore per pari
                End If
            Next count
            ' Only the first 26 letters can result, e.g. a sum of 53 gives 53 mod 26 = 1, the
            ' letter B.
            CalcolaCin = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ-. ", (appc1 Mod 26) + 1, 1)

        End Function


        ''' <summary>
        ''' Upper-cases and keeps only A to Z and 0 to 9, e.g. it60 x054-28 becomes IT60X05428.
        ''' </summary>
        Private Function NormalizzaIBAN(ByVal pCodice As String) As String
            ' toglie tutti i caratteri non significativi

            Dim k As Integer
            Dim appCarattere As String = ""
            Dim newIBAN As String = ""

            pCodice = UCase(pCodice)
            For k = 1 To Len(pCodice)
                appCarattere = Mid(pCodice, k, 1)
                If InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789", appCarattere, CompareMethod.Text) <> 0 Then
                    newIBAN = newIBAN & appCarattere
                End If
            Next k

            Return newIBAN

        End Function

        ''' <summary>
        ''' A 27-character IBAN prints in groups of four with a final group of three; anything else
        ''' prints only CC in groups of four, dropping the other parts, e.g. 000000123456 gives 0000
        ''' 0012 3456.
        ''' </summary>
        Public Function ToFormat() As String

            Dim str As String = ToString.Trim
            If IsIBAN AndAlso str.Length = 27 Then
                Return str.Substring(0, 4) & " " & str.Substring(4, 4) & " " & str.Substring(8, 4) & " " & str.Substring(12, 4) & " " & str.Substring(16, 4) & " " & str.Substring(20, 4) & " " & str.Substring(24, 3)
            Else
                Dim app As String = CC
                Dim Tmp As String = ""
                Do While app > ""
                    Tmp &= Left(app, 4) & " "
                    If app.Length > 4 Then
                        app = app.Substring(4)
                    Else
                        app = ""
                    End If
                Loop
                Return RTrim(Tmp)
            End If

        End Function

        Public ReadOnly Property IsEmpty() As Boolean
            Get
                ' Reads the backing fields rather than the properties, so it does not trigger the
                ' CountryCode getter's IT fill-in.
                Return (mCountryCode & mCountryDigits & mCIN & mABI & mCAB & mCC).Trim = ""
            End Get
        End Property

        Private BoundFieldName As String
        Private Row As DataRow

        ''' <summary>
        ''' Loads the row's column into the parts, then binds to it; DBNull loads as empty.
        ''' </summary>
        Public Sub BindTo(ByVal Row As DataRow, ByVal FieldName As String)
            ' The binding is cleared first so the setter calls inside FromString do not write into
            ' a previously bound row; the new row is attached only after loading.
            BoundFieldName = String.Empty
            If Not IsDBNull(Row(FieldName)) Then
                FromString(CStr(Row(FieldName)))
            Else
                FromString("")
            End If
            BoundFieldName = FieldName
            Me.Row = Row

        End Sub

        ''' <summary>
        ''' Writes the joined code into the bound row column, if any, before raising Changed, so
        ''' handlers already see the row updated.
        ''' </summary>
        Public Sub DoChanged(ByVal e As EventArgs)

            If BoundFieldName <> "" Then Row(BoundFieldName) = ToString()
            RaiseEvent Changed(Me, e)

        End Sub

        Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

    End Class

End Namespace
