Option Compare Text

Namespace Country.Italy
''' <summary>
''' Rappresentazione di una Partita IVA italiana
''' </summary>
Public Class PartitaIva

    Private mPartitaIva As String
    Private Row As DataRow
    Private BoundFieldName As String


    Public Sub New()
        mPartitaIva = String.Empty
    End Sub

    Public Sub New(ByVal PartitaIva As String)
        FromString(PartitaIva)
    End Sub

    Public Sub Clear()
        ' Unlike FromString, this raises no Changed event and leaves the bound row field
        ' untouched.
        mPartitaIva = ""
    End Sub

    Public Sub FromString(ByVal Value As String)
        ' Under Option Compare Text, Nothing compares equal to an empty string, so both Nothing
        ' and "" clear the value.
        If Value > String.Empty Then
            ' The stored form is upper case with every space removed. For example, " it 012 345 "
            ' becomes "IT012345".
            mPartitaIva = Value.Trim.ToUpper.Replace(" ", "")
        Else
            mPartitaIva = String.Empty
        End If
        ' This runs on every load, including from the constructor and BindTo. When bound, the row
        ' field receives the normalized text.
        DoChanged(New EventArgs())
    End Sub

    Public Overrides Function ToString() As String
        If mPartitaIva = "" Then
            Return String.Empty
        Else
            Return mPartitaIva
        End If
    End Function

    ''' <summary>
    ''' Ritorna il prefisso geografico della nazione, ad es. IT per l'Italia e CH per la Svizzera.
    ''' </summary>
    Public ReadOnly Property CountyCode() As String
        Get
            Dim Value As String = ToString()
            ' A prefix counts only when both leading characters sort after "9". "IT01234567897"
            ' gives "IT"; a value starting with a digit has no country code.
            If Not IsEmpty AndAlso Value.Length > 1 AndAlso (mPartitaIva.Substring(0, 1) > "9" And mPartitaIva.Substring(1, 1) > "9") Then
                Return mPartitaIva.Substring(0, 2)
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Ritorna la parte numerica della Partita IVA, senza i 2 caratteri geografici.
    ''' </summary>
    Public ReadOnly Property NumberPart() As String
        Get
            If Not IsEmpty() Then
                If ToString().Length > 1 Then
                    If ToString().Substring(0, 1) > "9" And ToString().Substring(1, 1) > "9" Then
                        ' The two-letter prefix is dropped, so "IT01234567897" gives
                        ' "01234567897". A single character gives an empty string.
                        Return ToString().Substring(2)
                    Else
                        Return ToString()
                    End If
                End If
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Numero corrispondente al membro, 7 cifre. ATTENZIONE: questa è il numero progressivo dell'attività in una determinata provincia (13 in Svizzera, 107 in Italia).
    ''' </summary>
    Public ReadOnly Property MemberPart() As String
        Get
            If NumberPart.Length >= 7 Then
                ' This needs a number part of at least 7 characters. For example, "01234567897"
                ' gives "0123456".
                Return NumberPart.Substring(0, 7)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Numero corrispondente alla provincia di riferimento del membro. Ad es. 013 in Svizzera per la provicia URI. ATTENZIONE: è un codice statistico, non corrisponde necessariamente all'attività operativa dell'impresa (purtroppo).
    ''' </summary>
    Public ReadOnly Property ZonePart() As String
        Get
            If NumberPart.Length >= 10 Then
                ' Characters 8 to 10 of the number part, for example "789" for "01234567897".
                Return NumberPart.Substring(7, 3)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cifra di controllo della partita IVA
    ''' </summary>
    Public ReadOnly Property CheckDigit() As String
        Get
            If NumberPart.Length = 11 Then
                Return NumberPart.Substring(10, 1)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property IsPrivate() As Boolean
        Get
            ' The match ignores case, although FromString stores the value upper case.
            Return mPartitaIva.ToLower.StartsWith("privat")
        End Get
    End Property

    Public ReadOnly Property IsPartitaIVA() As Boolean
        Get
            ' Besides passing Validate, the number part must start with a digit from 0 to 5.
            Return (Not IsEmpty()) AndAlso Validate() AndAlso NumberPart.Substring(0, 1) < "6"
        End Get
    End Property

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return mPartitaIva = ""
        End Get
    End Property

    Public Function Validate() As Boolean
        Dim ParitaIva As String = NumberPart
        Dim DigitCount As Integer
        Dim C As Short
        Dim Sum As Short
        Dim Tmp As Short
        Dim InputControlCifra As Short

        ' Only 11-character number parts with no prefix or the IT prefix, in any case, are
        ' checked. Everything else is invalid.
        If ParitaIva.Length = 11 And (CountyCode = "" OrElse CountyCode = "IT") Then
            For C = 0 To 10
                Dim Digit As String = ParitaIva.Substring(C, 1)
                If Digit >= "0" AndAlso Digit <= "9" Then
                    DigitCount += 1
                End If
            Next
            ' All 11 characters must be digits before Val is applied.
            If DigitCount <> 11 Then
                Return False
            End If

            ' Somma i numeri in posizione dispari
            For C = 0 To 9 Step 2
                Sum += Val(ParitaIva.Substring(C, 1))
            Next C

            ' Somma i numeri in posizione pari, raddoppiati
            For C = 1 To 9 Step 2
                ' A doubled digit above 9 contributes its digit sum. For example, 7 doubles to 14
                ' and counts as 5.
                Tmp = Val(ParitaIva.Substring(C, 1)) * 2
                ' Somma le cifre se Tmp è maggiore di 9
                Sum += Tmp \ 10 + Tmp Mod 10
            Next C

            ' Confronto con la cifra di controllo
            InputControlCifra = Val(ParitaIva.Substring(10, 1))
            ' Worked example for "01234567897": positions 0+2+4+6+8 give 20, doubled positions
            ' 2+6+1+5+9 give 23, total 43, so the check digit must be 7.
            If (Sum Mod 10) = 0 And (InputControlCifra = 0) Then
                Return True
            ElseIf 10 - Sum Mod 10 = InputControlCifra Then
                Return True
            End If
        End If

        Return False

    End Function

    Public Function ToFormat() As String
        Dim Value As String = ToFormatNumber()
        ' The country code is added only when the number itself formats, for example "IT 01 234
        ' 567 897".
        If Value > "" And CountyCode > "" Then
            Value = CountyCode + " " + Value
        End If
        Return Value
    End Function

    Public Function ToFormatNumber() As String
        Dim Value As String = NumberPart
        ' Groups an 11-character number as 2-3-3-3. Any other length gives an empty string.
        If Value.Length = 11 Then
            Return Value.Substring(0, 2) & " " & Value.Substring(2, 3) & " " & Value.Substring(5, 3) & " " & Value.Substring(8, 3)
        Else
            Return String.Empty
        End If
    End Function

    Public Sub BindTo(ByVal Row As DataRow, ByVal FieldName As String)
        BoundFieldName = String.Empty
        ' A DBNull field loads as empty.
        If Not IsDBNull(Row(FieldName)) Then
            FromString(Row(FieldName))
        Else
            FromString(String.Empty)
        End If
        ' Row and field are stored after the load, so loading does not write into the new row.
        ' Later FromString calls do.
        BoundFieldName = FieldName
        Me.Row = Row
    End Sub

    Public Sub DoChanged(ByVal e As System.EventArgs)
        If BoundFieldName <> "" Then
            ' The row is updated before Changed is raised, so handlers already see the new field
            ' value.
            Row(BoundFieldName) = ToString()
        End If
        RaiseEvent Changed(Me, e)
    End Sub

    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)
End Class
End Namespace
