' Holds an IBAN string, splits it into country code, check digits and account part, and checks it
' by recomputing the check digits with a mod-97 long division done on digit strings. Validate
' first compares the space-stripped length with the per-country length table, then rebuilds the
' code from country and account parts through NormalizeIBAN, AlfaToNumber and DivisioneIntera. A
' value can be bound to a DataRow field with BindTo; after that, each accepted change goes through
' DoChanged, which writes it to that field and raises Changed. Option Compare Text makes every
' string comparison here case-insensitive.
Option Compare Text

Namespace Country
    Public Class IBAN
        Private mValue As String
        ''' <summary>
        ''' BindTo sets Row and BoundFieldName together; an empty BoundFieldName means changes are
        ''' not written back.
        ''' </summary>
        Private Row As System.Data.DataRow, BoundFieldName As String

        Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Property Value() As String
            Get
                Return mValue
            End Get
            Set(ByVal value As String)
                ' Under text comparison a change of letter case alone is not a change, so the
                ' stored text and the bound field keep the old casing and no event fires.
                If mValue <> value Then
                    mValue = value
                    Me.DoChanged(New System.EventArgs())
                End If
            End Set
        End Property
        Public ReadOnly Property CountryCode() As String
            Get
                ' The parts are cut from the raw Value, not from IBANCode, so spaces inside the
                ' first four characters shift them.
                If Value > "" AndAlso Value.Length >= 2 Then
                    Return Value.Substring(0, 2)
                End If
                Return ""
            End Get
        End Property
        Public ReadOnly Property CheckDigits() As String
            Get
                If Value > "" AndAlso Value.Length >= 4 Then
                    Return Value.Substring(2, 2)
                End If
                Return ""
            End Get
        End Property
        Public ReadOnly Property BranchAccount() As String
            Get
                If Value > "" AndAlso Value.Length > 4 Then
                    Return Value.Substring(4)
                End If
                Return ""
            End Get
        End Property
        Public ReadOnly Property Validate() As Boolean
            Get
                Dim sCode As String = Me.CountryCode
                ' An unknown country (table length 0) or a stripped length that differs from the
                ' table falls through to the Boolean default False, e.g. an IT code of 26
                ' characters against 27.
                If CountryCode > "" AndAlso CountryCode.Length >= 2 AndAlso Me.IBANCode().Length = Me.CodeLenOfCountry Then
                    Return (Me.ComputeCheckDigits = Me.CheckDigits)
                End If
            End Get
        End Property
        Public ReadOnly Property CodeLenOfCountry() As Integer
            Get
                Return Me.CodeLenByCountry(Me.CountryCode)
            End Get
        End Property
        Public Shared Function CodeLenByCountry(ByVal CountryCode As String) As Integer
            ' Codes not in the list fall out of the Select and return 0, so Validate rejects them.
            If CountryCode = "" Then Return 0
            Select Case CountryCode.ToUpper
                ' 31 car
                Case "MT" : Return 31
                ' 30 car
                Case "KW", "MU" : Return 30
                ' 29 car
                Case "PS" : Return 29
                ' 28 car
                Case "AL", "AZ", "CY", "DO", "GT", "HU", "LB", "PL" : Return 28
                ' 27 car
                Case "FR", "GR", "IT", "MR", "MC", "SM" : Return 27
                ' 26 car
                Case "IS", "TR" : Return 26
                ' 25 car
                Case "PT" : Return 25
                ' 24 car
                Case "AD", "CZ", "MD", "PK", "RO", "SA", "SK", "ES", "SE", "TN", "VG" : Return 24
                ' 23 car
                Case "GI", "IL", "AE" : Return 23
                ' 22 car
                Case "BH", "BG", "GE", "DE", "IE", "ME", "RS", "GB" : Return 22
                ' 21 car
                Case "CR", "HR", "LV", "LI", "CH" : Return 21
                ' 20 car
                Case "AT", "BA", "EE", "KZ", "LT", "LU" : Return 20
                ' 19 car
                Case "MK", "SI" : Return 19
                ' 18 car
                Case "DK", "FO", "FI", "GL", "NL" : Return 18
                ' 16 car
                Case "BE" : Return 16
                ' 15 car
                Case "NO" : Return 15
            End Select
        End Function
        Private Function ComputeCheckDigits() As String
            Dim Codice As String = Me.ComputeIBAN()
            If Codice > "" AndAlso Codice.Length >= 4 Then
                Return Codice.Substring(2, 2)
            End If
            Return ""
        End Function
        Private Function ComputeIBAN() As String
            Dim nUltimaCifraCheck As Integer = Val(97), nCodiceBBAN_Calcolato As Integer
            Dim Codice As String = Me.BranchAccount()
            Dim ValoreCodice As String = Codice
            Codice = NormalizeIBAN(ValoreCodice)

            ' The check digits are replaced by "00" and the first four characters are moved to the
            ' end before numbering, so for IT with account part X the string becomes X followed by
            ' "IT00".
            ValoreCodice = Me.CountryCode & "00" & Codice
            ValoreCodice = Mid(ValoreCodice, 5) + Left(ValoreCodice, 4)

            Dim CodiceNumerized As String = AlfaToNumber(ValoreCodice)
            Dim Resto As String() = Me.DivisioneIntera(CodiceNumerized, nUltimaCifraCheck)
            nCodiceBBAN_Calcolato = Resto(1)
            ' 97 is the modulus and 98 minus the remainder is the check value; a remainder of 95
            ' gives 3, which the "00" format writes as "03".
            nCodiceBBAN_Calcolato = (nUltimaCifraCheck + 1) - nCodiceBBAN_Calcolato

            ComputeIBAN = Me.CountryCode & Format(nCodiceBBAN_Calcolato, "00") & Codice
        End Function
        Private Function NormalizeIBAN(ByVal pCodice As String) As String
            Dim Risultato As String, Codice As String, nCarattere As Integer

            Risultato = ""
            pCodice = UCase(pCodice)

            For nCarattere = 1 To Len(pCodice)
                Codice = Mid(pCodice, nCarattere, 1)
                ' InStr returns a position and any nonzero value counts as True, so only letters
                ' and digits are kept; spaces and punctuation are dropped.
                If InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789", Codice, vbTextCompare) Then
                    Risultato = Risultato & Codice
                End If
            Next

            NormalizeIBAN = Risultato
        End Function
        Private Function AlfaToNumber(ByVal pCodice As String) As String
            Dim Risultato As String, Ripetizioni As Integer, Codice As String, pPosizione As Integer

            Risultato = ""

            For Ripetizioni = 1 To Len(pCodice)
                Codice = Mid(pCodice, Ripetizioni, 1)
                pPosizione = InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", Codice, vbTextCompare)
                ' Letters map to A=10 through Z=35, always two digits; every other character,
                ' digits included, is copied unchanged.
                If pPosizione Then
                    Risultato = Risultato & (pPosizione + 9)
                Else
                    Risultato = Risultato & Codice
                End If
            Next

            AlfaToNumber = Risultato
        End Function
        ''' <summary>
        ''' Divides a decimal digit string one digit at a time, so the whole number never has to fit
        ''' in a numeric type. Element 0 holds the quotient and element 1 the remainder, both as
        ''' text; ComputeIBAN reads only the remainder.
        ''' </summary>
        Private Function DivisioneIntera(ByVal pDividendo As String, ByVal pDivisore As String) As String()
            Dim Risultato(1) As String, Resto As String, CarattereLetto As String
            Dim Dividendo As Double, Divisore As Double, Ripetizioni As Integer
            Dim DoveDividere As Integer, ZeroContati As Integer

            Divisore = pDivisore
            Resto = ""
            DoveDividere = 0

            Risultato(0) = ""

            For Ripetizioni = 1 To Len(pDividendo)
                CarattereLetto = Mid(pDividendo, Ripetizioni, 1)
                Resto = Resto & CarattereLetto
                ' The carried remainder is below the divisor, so after one more digit the value
                ' stays below ten times the divisor, and each step yields a single quotient digit.
                ' Worked example: "1000" divided by 97 steps through 1, 10, 100 (quotient 1,
                ' remainder 3) and 30, giving quotient "0010" and remainder "30".
                Dividendo = Resto
                ZeroContati = 0
                'divisione euclidea
                Do While Dividendo >= Divisore
                    ' Without this exit, a zero divisor would loop forever.
                    If Divisore = 0 Then
                        Exit Do
                    End If
                    Dividendo = Dividendo - Divisore
                    ZeroContati = ZeroContati + 1
                Loop
                Risultato(0) = Risultato(0) & Format(ZeroContati, "0")
                Resto = Format(Dividendo, "0")
            Next

            Risultato(1) = Resto

            ' Leading zeros are stripped but at least one digit is kept; an empty dividend yields
            ' "0".
            Do While Left(Risultato(0), 1) = "0" And Len(Risultato(0)) > 1
                Risultato(0) = Mid(Risultato(0), 2)
            Loop

            If Risultato(0) = "" Then
                Risultato(0) = "0"
            End If

            DivisioneIntera = Risultato
        End Function
        Public Function IBANCode() As String
            ' Removes the spaces and upper-cases the result; used for the length check and by
            ' ToFormat.
            If mValue > "" Then Return mValue.Replace(" ", "").Trim.ToUpper()
            Return ""
        End Function
        Public Overrides Function ToString() As String
            Return Me.Value
        End Function
        Public Function ToFormat() As String
            If Me.Value = "" Then Return ""
            Dim nResult As String = ""
            Dim sCode As String = Me.IBANCode
            ' Builds groups of four characters separated by one space, with a shorter last group;
            ' a 27-character IT code gives six groups of four and one of three.
            Do While sCode > ""
                Dim Temp As String = ""
                If sCode.Length >= 4 Then
                    Temp = sCode.Substring(0, 4)
                    sCode = sCode.Substring(4)
                Else
                    Temp = sCode
                    sCode = ""
                End If
                If nResult > "" Then nResult &= " "
                nResult &= Temp
            Loop
            Return nResult
        End Function
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                ' Value = "" is also true when Value is Nothing, so OrElse keeps Trim from being
                ' called on Nothing.
                Return (Me.Value = "" OrElse Me.Value.Trim = "")
            End Get
        End Property
        Public Sub New()

        End Sub
        Public Sub New(Value As String)
            Me.Value = Value
        End Sub
        Public Sub BindTo(ByVal Row As System.Data.DataRow, ByVal FieldName As String)
            ' Cleared first so that setting Value below writes neither to the new field nor to a
            ' previously bound row; Changed is still raised if the loaded text differs. A DBNull
            ' field loads as "".
            Me.BoundFieldName = ""
            If Not IsDBNull(Row(FieldName)) Then
                Me.Value = Row(FieldName)
            Else
                Me.Value = ""
            End If
            Me.BoundFieldName = FieldName
            Me.Row = Row
        End Sub
        Public Sub DoChanged(ByVal e As System.EventArgs)
            ' The row is updated before the event, so handlers already see the new value in the
            ' field.
            If Me.BoundFieldName <> "" Then Me.Row(Me.BoundFieldName) = Me.Value

            RaiseEvent Changed(Me, e)
        End Sub
    End Class
End Namespace
