Option Compare Text

Namespace Country
    ''' <summary>
    ''' Only the prefixes IT, CHE, DE and ATU are checked or formatted.
    ''' </summary>
    Public Class UID
        Public UIDCode As String
        Public Sub New()
        End Sub
        Public Sub New(UIDCode As String)
            Me.UIDCode = UIDCode
        End Sub
        ''' <summary> Prefix to recognize the country of the UID code.
        ''' Usually the code is 2 char; but for Switzerland is CHE. </summary>
        ''' <returns>The prefix, if available, else empty string.</returns>
        ''' <remarks>Chars are autoupcased, spaces are ignored.</remarks>
        Public ReadOnly Property CountyPrefix() As String
            Get
                ' UIDCode must not be Nothing here, since Trim is called on it directly.
                If UIDCode.Trim = String.Empty Then Return String.Empty

                Dim Result As String = String.Empty

                Dim Original As String = UIDCode.Replace(" ", String.Empty).ToUpper
                If Original.Length < 2 Then Return String.Empty

                ' Takes up to three leading letters and stops at the first non-letter, so
                ' "ATU12345675" gives ATU and "DE123456788" gives DE.
                For nChar As Integer = 0 To Math.Min(2, Original.Length - 1)
                    Dim [cChar] As String = Original.Substring(nChar, 1)
                    If [cChar] < "A" OrElse [cChar] > "Z" Then Exit For
                    Result &= Original.Substring(nChar, 1)
                Next

                ' A bare 11-character code without letters is taken as Italian.
                If (Result = String.Empty) AndAlso (UIDCode.Replace(" ", String.Empty).Length = 11) Then Result = "IT"

                Return Result
            End Get
        End Property
        ''' <summary> Original code without any prefix. </summary>
        ''' <returns>The numeric part of the UID, if any. Empty if not Number found (ex.: only alpha).</returns>
        ''' <remarks>Spaces are deleted. </remarks>
        Public ReadOnly Property NumericCode() As String
            Get
                If UIDCode = "" OrElse UIDCode.Trim = "" Then Return ""

                Dim Result As String = ""
                Dim Original As String = UIDCode.Replace(" ", "")

                ' Keeps digits wherever they stand, so "CHE-123.456.788" gives "123456788".
                For nChar As Integer = 0 To Original.Length - 1
                    Dim [cChar] As String = Original.Substring(nChar, 1)
                    If [cChar] >= "0" AndAlso [cChar] <= "9" Then
                        Result &= Original.Substring(nChar, 1)
                    End If
                Next
                Return Result
            End Get
        End Property
        ''' <summary> Just think it is not the correct one. </summary>
        ''' <returns>The last char of the result of the NumericCode.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CheckDigit() As Char
            Get
                Dim Original As String = Me.NumericCode
                If Original > "" Then
                    Return Microsoft.VisualBasic.Right(Original, 1)
                End If
            End Get
        End Property
        ''' <summary> Validate the UIDCode supporting the most used UID. It is proper to call Validate to validate. </summary>
        ''' <returns>See IsSuppoted for the unsupported types.</returns>
        ''' <remarks></remarks>
        Public Function Validate() As Boolean
            ' The support flag is discarded, so unsupported countries report as valid.
            Dim IsSupported As Boolean = False
            Return Validate(IsSupported)
        End Function
        ''' <summary> Validate the UIDCode supporting the most used UID. </summary>
        ''' <param name="IsSupported">Have always to be True (default value); in case is false the returned value is always true.</param>
        ''' <returns>Allways true if log of the UID code is not supported. True if valid.</returns>
        ''' <remarks></remarks>
        Public Function Validate(ByRef IsSupported As Boolean) As Boolean
            ' Only the unsupported branch clears this, and that branch returns True.
            IsSupported = True
            Dim Prefix As String = Me.CountyPrefix
            Select Case Prefix
                Case "IT"
                    Dim nPiva As New cc.Country.Italy.PartitaIva(Me.UIDCode)
                    Validate = nPiva.Validate()
                Case "CHE" ' Swizzera 
                    ' Weights 5,4,3,2,7,6,5,4 cover the first eight digits. For 12345678 the sum
                    ' is 168, and 168 mod 11 = 3, so the ninth digit must be 8.
                    Return ValidateModule11Digit(Me.NumericCode, "54327654")
                Case "DE"
                    Return ValidateDeutschland(Me.NumericCode)
                Case "ATU"
                    Return ValidateÖsterreich(Me.NumericCode)
                Case Else
                    IsSupported = False
                    Return True
            End Select
        End Function
        ''' <summary> If exists prefix, a space and then UIDCode. </summary>
        ''' <returns>UID with format if supported for formatting (IT, CHE, DE, ATU).</returns>
        ''' <remarks></remarks>
        Public Function ToFormat() As String
            ' Unlisted prefixes, or a digit count other than 9 for CHE and DE or 8 for ATU, return
            ' UIDCode unchanged.
            Select Case Me.CountyPrefix
                Case "IT"
                    Dim nPiva As New cc.Country.Italy.PartitaIva(Me.UIDCode)
                    Return nPiva.ToFormat
                Case "CHE"
                    Dim cTemp As String = Me.NumericCode
                    If cTemp.Length = 9 Then
                        Return "CHE-" & cTemp.Substring(0, 3) & "." & cTemp.Substring(3, 3) & "." & cTemp.Substring(6, 3)
                    End If
                Case "DE"
                    Dim cTemp As String = Me.NumericCode
                    If cTemp.Length = 9 Then
                        Return "DE " & cTemp.Substring(0, 3) & " " & cTemp.Substring(3, 3) & " " & cTemp.Substring(6, 3)
                    End If
                Case "ATU"
                    Dim cTemp As String = Me.NumericCode
                    If cTemp.Length = 8 Then
                        Return "ATU " & cTemp.Substring(0, 4) & " " & cTemp.Substring(4, 4)
                    End If
            End Select

            Return Me.UIDCode
        End Function
#Region " Addictional Functions "
        ' ARGS:
        ' Code: codice da controllare (fino a 15 cifre)
        ' Mult: moltiplicatori; (di uguale lunghezza di Codice)
        ' RITORNA:
        ' il valore della somma delle moltiplicazioni CIFRA  * CIFRA_MOLTIPLICATORE
        Private Function GetModule11Sum(ByVal Code As String, _
                 ByVal Mult As String) As Integer
            Dim Count As Integer, CodeChar As Char, MultChar As Char

            ' calcolo il modulo 11:
            For Count = 0 To Mult.Length - 1
                ' Code must be at least as long as Mult, and only that many characters are summed,
                ' which leaves out a trailing check digit.
                CodeChar = Code.Substring(Count, 1)
                MultChar = Mult.Substring(Count, 1)
                GetModule11Sum += Val(CodeChar) * Val(MultChar)
            Next
        End Function
        ' ARGS:
        ' Code: codice da controllare (fino a 15 cifre)
        ' Mult: moltiplicatori; (di uguale lunghezza di Codice)
        ' RITORNA:
        ' il valore della cifra di controllo:
        Private Function GetModule11Digit(ByVal Code As String, _
                 ByVal Mult As String) As Integer
            GetModule11Digit = GetModule11Sum(Code, Mult) Mod 11
            ' A remainder r other than 0 becomes 11 - r. A remainder of 1 gives 10, which no
            ' single digit can match.
            If GetModule11Digit Then GetModule11Digit = 11 - GetModule11Digit
        End Function
        ' ARGS:
        ' Code: codice da controllare (fino a 15 cifre)
        '       L'ultima cifra e' di controllo.
        ' Mult: moltiplicatori; (di uguale lunghezza di Codice - 1)
        ' RITORNA:
        ' True se il calcolo delle cifre di controllo e' Corretta.
        ' Il numero e' valido
        Private Function ValidateModule11Digit(ByVal Code As String, _
                 ByVal Mult As String) As Boolean
            Dim nDigit As Integer
            If (Code Is Nothing) Then Return False
            ' Weighted digits plus one check digit, so CHE needs exactly 9 digits.
            If Code.Length <> Mult.Length + 1 Then Return False

            ' Som = la somma dei prodotti
            Dim Som As Integer = GetModule11Sum(Code, Mult)
            nDigit = GetModule11Digit(Code, Mult)
            If (nDigit = 10) Then Return False

            Dim CheckDigit As String = Microsoft.VisualBasic.Right(Code, 1)
            Return (nDigit.ToString = CheckDigit)
        End Function
        Private Function ValidateDeutschland(ByVal Code As String) As Boolean
            If (Code = "") OrElse (Code.Length <> 9) Then Return False
            ' For each of the first eight digits, (digit + running) mod 10 is used, with 10
            ' standing for 0, and then doubled mod 11. The running value stays in 1..10.
            Dim PrvCalc As Integer = 10, DgtId As Integer

            For Idx As Integer = 0 To 7
                Dim PrvDgt As Char = Code.Substring(Idx, 1)
                PrvCalc = Val(PrvDgt) + PrvCalc
                PrvCalc = PrvCalc Mod 10
                If (PrvCalc = 0) Then PrvCalc = 10
                PrvCalc = PrvCalc * 2
                PrvCalc = PrvCalc Mod 11
            Next
            ' For 12345678 the running value ends at 3, so the check is 8.
            DgtId = 11 - PrvCalc
            If DgtId = 10 Then DgtId = 0

            Dim CheckDigit As String = Microsoft.VisualBasic.Right(Code, 1)
            Return (DgtId.ToString = CheckDigit)
        End Function
        ''' <summary>Validate an Austria UID.</summary>
        ''' <param name="Code">Austria Code to validate.</param>
        ''' <returns>True if found the Checkdigit.</returns>
        Private Function ValidateÖsterreich(ByVal Code As String) As Boolean
            If (Code = "") OrElse (Code.Length <> 8) Then Return False

            ' Weights 1,2,1,2,1,2,1 apply to the first seven digits. A product of 10..18 counts as
            ' its digit sum, so 6*2 = 12 adds 3.
            Dim Mults As String = "1212121", Sum As Integer = 0
            For Idx As Integer = 0 To Mults.Length - 1
                Dim Car As Char = Code.Substring(Idx, 1)
                Dim Mult As Char = Mults.Substring(Idx, 1)
                Dim Prd As Integer = Val(Car) * Val(Mult)
                If Prd < 10 Then
                    Sum = Sum + Prd
                Else
                    Sum = Sum + (1 + Prd Mod 10)
                End If
            Next

            ' The sum is at most 63, so this stays within 33..96. For 1234567 the sum is 31 and 96
            ' - 31 = 65, so the check digit is 5.
            Sum = 96 - Sum

            Dim nDigit As Integer = Val(Microsoft.VisualBasic.Right(Sum.ToString, 1))
            Dim CheckDigit As String = Microsoft.VisualBasic.Right(Code, 1)
            Return (nDigit.ToString = CheckDigit)
        End Function

#End Region
    End Class
End Namespace
