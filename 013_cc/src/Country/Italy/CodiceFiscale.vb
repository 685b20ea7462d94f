' Holds one Italian tax code as a normalized uppercase string, cuts it into fixed-position parts,
' decodes birth date and sex from the date part, and checks the final control letter. FromString
' is the single way the value changes. Each change passes through DoChanged, which writes the
' value back into a DataRow when BindTo has bound one and then raises Changed. Validate recomputes
' the control letter for 16-character values and hands other non-empty values to PartitaIva, and
' the shared overload picks PartitaIva or this class by length. Option Compare Text makes every =
' and > string comparison here case-insensitive.
Option Compare Text

Namespace Country.Italy

    Public Class CodiceFiscale

#Region "Base"

        ''' <summary>
        ''' The normalized value is trimmed, uppercased and stripped of all spaces, or else
        ''' String.Empty. It is Nothing until FromString or Clear runs, and the = "" tests treat
        ''' Nothing as empty.
        ''' </summary>
        Private mCodiceFiscale As String

#End Region


        Public Sub New()
        End Sub

        Public Sub New(ByVal CodiceFiscale As String)
            FromString(CodiceFiscale)
        End Sub

        ''' <summary>
        ''' Clear does not call DoChanged, so a bound row keeps its old value and Changed is not
        ''' raised.
        ''' </summary>
        Public Sub Clear()
            mCodiceFiscale = ""
        End Sub

        Public Sub FromString(ByVal Value As String)
            ' Under Option Compare Text any non-empty string compares greater than String.Empty,
            ' while Nothing compares equal to it, so null input takes the Else branch.
            ' Whitespace-only input passes the test and then trims to empty.
            If Value > String.Empty Then
                ' Inner spaces are removed too, so "ab c" is stored as "ABC".
                mCodiceFiscale = Value.Trim.ToUpper.Replace(" ", "")
            Else
                mCodiceFiscale = String.Empty
            End If

            ' DoChanged is raised even when the value did not change, and it is what pushes the
            ' value into a bound row.
            DoChanged(New EventArgs)
        End Sub

        Public Overrides Function ToString() As String
            If mCodiceFiscale = "" Then Return String.Empty

            Return mCodiceFiscale
        End Function

#Region "Components"

        ''' <summary>
        ''' Returns characters 1-3. Left returns fewer characters when the value is shorter.
        ''' </summary>
        Public ReadOnly Property SecondNamePart() As String
            Get
                If ToString() > "" Then
                    Return Left(ToString, 3)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns characters 4-6 through 1-based Mid. A 5-character value yields only 2
        ''' characters.
        ''' </summary>
        Public ReadOnly Property FirstNamePart() As String
            Get
                If ToString().Length > 3 Then
                    Return Mid(ToString, 4, 3)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns characters 7-11. A truncated value can give fewer than 5, and BirthDate and
        ''' IsFemale reject that with their length check.
        ''' </summary>
        Public ReadOnly Property DatePart() As String
            Get
                If ToString().Length > 6 Then
                    Return Mid(ToString, 7, 5)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns characters 12-15 through 1-based Mid.
        ''' </summary>
        Public ReadOnly Property AreaPart() As String
            Get
                If ToString().Length > 11 Then
                    Return Mid(ToString, 12, 4)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Substring is 0-based, so index 15 is the 16th and last character of a full code.
        ''' </summary>
        Public ReadOnly Property CheckDigit() As String
            Get
                If ToString().Length > 15 Then
                    Return ToString.Substring(15, 1)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

#End Region

#Region "Date"

        ''' <summary>
        ''' Also true before any value is set, because Nothing compares equal to "".
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return ToString() = ""
            End Get
        End Property


        ''' <summary>
        ''' Reads the five date characters as a two-digit year, a month letter and a two-digit day.
        ''' Any failure is swallowed and the property returns Nothing, which for Date is
        ''' Date.MinValue. Failures include non-numeric digits, an unlisted month letter and an
        ''' impossible day.
        ''' </summary>
        Public ReadOnly Property BirthDate() As Date
            Get
                Dim Month As Short
                Dim DatePart As String = Me.DatePart()
                If DatePart.Length = 5 Then
                    Try
                        Dim Year As Short
                        ' CShort throws on non-digit characters, and the Catch below turns that
                        ' into the Nothing result.
                        Year = CShort(DatePart.Substring(0, 2))
                        Dim MonthString As String = DatePart.Substring(2, 1)
                        Dim Day As Short
                        Day = CShort(DatePart.Substring(3, 2))

                        ' The pivot is the current two-digit year. Year digits at or below it get
                        ' 2000 added and larger ones get 1900, so digits 10 give 2010 once the
                        ' current two-digit year is 10 or more, and 1910 otherwise.
                        If Year <= Val(Now.ToString("yy")) Then
                            Year += 2000
                        Else
                            Year += 1900
                        End If

                        ' The twelve letters map to months 1-12 in this fixed order, and text
                        ' comparison also accepts lowercase. Any other letter leaves Month at 0,
                        ' so New Date throws and the Catch returns Nothing.
                        Select Case MonthString
                            Case "A" : Month = 1
                            Case "B" : Month = 2
                            Case "C" : Month = 3
                            Case "D" : Month = 4
                            Case "E" : Month = 5
                            Case "H" : Month = 6
                            Case "L" : Month = 7
                            Case "M" : Month = 8
                            Case "P" : Month = 9
                            Case "R" : Month = 10
                            Case "S" : Month = 11
                            Case "T" : Month = 12
                        End Select

                        ' Day digits above 31 carry an offset of 40, the same test IsFemale uses:
                        ' 45 becomes day 5.
                        If Day > 31 Then Day -= 40

                        Return New Date(Year, Month, Day)
                    Catch Ex As Exception

                    End Try
                End If

                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' BirthDate is evaluated twice here, and each call parses again. MinValue is the failure
        ''' value BirthDate returns, so an undecodable date gives Nothing.
        ''' </summary>
        Public ReadOnly Property BirthDay() As NorlaRix.Time.Day
            Get
                If BirthDate.Equals(Date.MinValue) = False Then Return New NorlaRix.Time.Day(BirthDate)

                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' True only when the two day digits parse and exceed 31, as with 41-71. Short or
        ''' non-numeric date parts give False.
        ''' </summary>
        Public ReadOnly Property IsFemale() As Boolean
            Get
                Dim DatePart As String = Me.DatePart

                If DatePart.Length = 5 Then
                    Try
                        Dim Day As Short
                        Day = CShort(DatePart.Substring(3, 2))
                        If Day > 31 Then Return True
                    Catch ex As Exception

                    End Try
                End If

                Return False
            End Get
        End Property

#End Region

#Region "Validator"

        ''' <summary>
        ''' For a 16-character value, each of the first 15 characters is turned into a number, using
        ''' one table for odd 0-based indices and another for even ones. Sum Mod 26 is mapped to a
        ''' letter A-Z and compared with character 16. Other non-empty lengths go to
        ''' PartitaIva.Validate, and an empty value is invalid.
        ''' </summary>
        Public Function Validate() As Boolean
            If ToString.Length = 16 Then
                Dim Value As String = ToString()

                Dim X As Short
                Dim [Char] As String

                Dim ValuePari As Short
                Dim ValueDispari As Short
                Dim Sum As Short


                ' Index 0 stays unused so that VeriNum, which runs 1-26, indexes directly: 1 gives
                ' A and 26 gives Z.
                Dim CharList(26) As String
                CharList(1) = "A"
                CharList(2) = "B"
                CharList(3) = "C"
                CharList(4) = "D"
                CharList(5) = "E"
                CharList(6) = "F"
                CharList(7) = "G"
                CharList(8) = "H"
                CharList(9) = "I"
                CharList(10) = "J"
                CharList(11) = "K"
                CharList(12) = "L"
                CharList(13) = "M"
                CharList(14) = "N"
                CharList(15) = "O"
                CharList(16) = "P"
                CharList(17) = "Q"
                CharList(18) = "R"
                CharList(19) = "S"
                CharList(20) = "T"
                CharList(21) = "U"
                CharList(22) = "V"
                CharList(23) = "W"
                CharList(24) = "X"
                CharList(25) = "Y"
                CharList(26) = "Z"

                ' These are 0-based indices 1, 3, ..., 13, seven characters in all. Digits count
                ' as their own value and letters A-Z as 0-25.
                For X = 1 To 13 Step 2
                    [Char] = Value.Substring(X, 1)

                    If [Char] = "0" Then
                        ValuePari = 0
                    ElseIf [Char] = "1" Then
                        ValuePari = 1
                    ElseIf [Char] = "2" Then
                        ValuePari = 2
                    ElseIf [Char] = "3" Then
                        ValuePari = 3
                    ElseIf [Char] = "4" Then
                        ValuePari = 4
                    ElseIf [Char] = "5" Then
                        ValuePari = 5
                    ElseIf [Char] = "6" Then
                        ValuePari = 6
                    ElseIf [Char] = "7" Then
                        ValuePari = 7
                    ElseIf [Char] = "8" Then
                        ValuePari = 8
                    ElseIf [Char] = "9" Then
                        ValuePari = 9
                    ElseIf [Char] = "A" Then
                        ValuePari = 0
                    ElseIf [Char] = "B" Then
                        ValuePari = 1
                    ElseIf [Char] = "C" Then
                        ValuePari = 2
                    ElseIf [Char] = "D" Then
                        ValuePari = 3
                    ElseIf [Char] = "E" Then
                        ValuePari = 4
                    ElseIf [Char] = "F" Then
                        ValuePari = 5
                    ElseIf [Char] = "G" Then
                        ValuePari = 6
                    ElseIf [Char] = "H" Then
                        ValuePari = 7
                    ElseIf [Char] = "I" Then
                        ValuePari = 8
                    ElseIf [Char] = "J" Then
                        ValuePari = 9
                    ElseIf [Char] = "K" Then
                        ValuePari = 10
                    ElseIf [Char] = "L" Then
                        ValuePari = 11
                    ElseIf [Char] = "M" Then
                        ValuePari = 12
                    ElseIf [Char] = "N" Then
                        ValuePari = 13
                    ElseIf [Char] = "O" Then
                        ValuePari = 14
                    ElseIf [Char] = "P" Then
                        ValuePari = 15
                    ElseIf [Char] = "Q" Then
                        ValuePari = 16
                    ElseIf [Char] = "R" Then
                        ValuePari = 17
                    ElseIf [Char] = "S" Then
                        ValuePari = 18
                    ElseIf [Char] = "T" Then
                        ValuePari = 19
                    ElseIf [Char] = "U" Then
                        ValuePari = 20
                    ElseIf [Char] = "V" Then
                        ValuePari = 21
                    ElseIf [Char] = "W" Then
                        ValuePari = 22
                    ElseIf [Char] = "X" Then
                        ValuePari = 23
                    ElseIf [Char] = "Y" Then
                        ValuePari = 24
                    ElseIf [Char] = "Z" Then
                        ValuePari = 25
                    End If

                    ' Each table value is at most 25, and 15 characters are summed, so Sum stays
                    ' at or below 375 and fits in a Short.
                    Sum += ValuePari
                Next

                ' These are 0-based indices 0, 2, ..., 14, eight characters. The table is
                ' non-linear, and each digit shares the value of the letter at the same position:
                ' 0 and A are both 1, 9 and J are both 21.
                For X = 0 To 14 Step 2
                    [Char] = Value.Substring(X, 1)

                    If [Char] = "0" Then
                        ValueDispari = 1
                    ElseIf [Char] = "1" Then
                        ValueDispari = 0
                    ElseIf [Char] = "2" Then
                        ValueDispari = 5
                    ElseIf [Char] = "3" Then
                        ValueDispari = 7
                    ElseIf [Char] = "4" Then
                        ValueDispari = 9
                    ElseIf [Char] = "5" Then
                        ValueDispari = 13
                    ElseIf [Char] = "6" Then
                        ValueDispari = 15
                    ElseIf [Char] = "7" Then
                        ValueDispari = 17
                    ElseIf [Char] = "8" Then
                        ValueDispari = 19
                    ElseIf [Char] = "9" Then
                        ValueDispari = 21
                    ElseIf [Char] = "A" Then
                        ValueDispari = 1
                    ElseIf [Char] = "B" Then
                        ValueDispari = 0
                    ElseIf [Char] = "C" Then
                        ValueDispari = 5
                    ElseIf [Char] = "D" Then
                        ValueDispari = 7
                    ElseIf [Char] = "E" Then
                        ValueDispari = 9
                    ElseIf [Char] = "F" Then
                        ValueDispari = 13
                    ElseIf [Char] = "G" Then
                        ValueDispari = 15
                    ElseIf [Char] = "H" Then
                        ValueDispari = 17
                    ElseIf [Char] = "I" Then
                        ValueDispari = 19
                    ElseIf [Char] = "J" Then
                        ValueDispari = 21
                    ElseIf [Char] = "K" Then
                        ValueDispari = 2
                    ElseIf [Char] = "L" Then
                        ValueDispari = 4
                    ElseIf [Char] = "M" Then
                        ValueDispari = 18
                    ElseIf [Char] = "N" Then
                        ValueDispari = 20
                    ElseIf [Char] = "O" Then
                        ValueDispari = 11
                    ElseIf [Char] = "P" Then
                        ValueDispari = 3
                    ElseIf [Char] = "Q" Then
                        ValueDispari = 6
                    ElseIf [Char] = "R" Then
                        ValueDispari = 8
                    ElseIf [Char] = "S" Then
                        ValueDispari = 12
                    ElseIf [Char] = "T" Then
                        ValueDispari = 14
                    ElseIf [Char] = "U" Then
                        ValueDispari = 16
                    ElseIf [Char] = "V" Then
                        ValueDispari = 10
                    ElseIf [Char] = "W" Then
                        ValueDispari = 22
                    ElseIf [Char] = "X" Then
                        ValueDispari = 25
                    ElseIf [Char] = "Y" Then
                        ValueDispari = 24
                    ElseIf [Char] = "Z" Then
                        ValueDispari = 23
                    End If

                    Sum += ValueDispari
                Next

                Dim VeriNum As Short
                ' Example: a Sum of 53 gives 53 Mod 26 = 1, so VeriNum is 2 and the letter is "B".
                ' Any multiple of 26 gives "A".
                VeriNum = (Sum Mod 26) + 1
                Dim VeriElement As String

                VeriElement = CharList(VeriNum)

                ' Compared with the last character, and text comparison makes the check
                ' case-insensitive.
                If VeriElement <> UCase(Right(Value, 1)) Then Return False

                Return True
            Else
                ' Values of other lengths, such as 11 characters, are judged by PartitaIva
                ' instead. Only an empty value returns False outright.
                If mCodiceFiscale > "" Then
                    Dim Cf As New PartitaIva(mCodiceFiscale)
                    Return Cf.Validate()
                Else
                    Return False
                End If

            End If
        End Function


        ''' <summary>
        ''' Null or empty input is accepted only when AllowEmpty is True, since VB's = treats
        ''' Nothing as "". After spaces are removed, up to 11 characters go to PartitaIva and longer
        ''' ones to a CodiceFiscale instance, whose constructor also trims and uppercases. Lengths
        ''' 12-15 then reach PartitaIva through the instance Validate.
        ''' </summary>
        Public Shared Function Validate(ByVal Codice As String, ByVal AllowEmpty As Boolean) As Boolean
            If Codice = "" Then
                If AllowEmpty Then
                    Return True
                Else
                    Return False
                End If
            End If

            Codice = Codice.Replace(" ", "")

            If Codice.Length <= 11 Then
                Dim P As New PartitaIva(Codice)
                Return P.Validate()
            Else
                Dim C As New CodiceFiscale(Codice)
                Return C.Validate()
            End If
        End Function

#End Region

        ''' <summary>
        ''' An 11-character value is grouped 2-3-3-3 and a 16-character one 3-3-5-4-1, matching the
        ''' component properties. For example, ABCDEF12G34H567I becomes "ABC DEF 12G34 H567 I".
        ''' Other lengths give String.Empty.
        ''' </summary>
        Public Function ToFormat() As String
            Dim Value As String = ToString()

            Select Case Value.Length
                Case 11
                    Return Value.Substring(0, 2) & " " & Value.Substring(2, 3) & " " & Value.Substring(5, 3) & " " & Value.Substring(8, 3)
                Case 16
                    Return Value.Substring(0, 3) & " " & Value.Substring(3, 3) & " " & Value.Substring(6, 5) & " " & Value.Substring(11, 4) & " " & Value.Substring(15, 1)
                Case Else
                    Return String.Empty
            End Select
        End Function

#Region "Binding"

        ''' <summary>
        ''' Both fields are set together by BindTo. DoChanged writes to Row only while
        ''' BoundFieldName is non-empty.
        ''' </summary>
        Private Row As DataRow
        Private BoundFieldName As String

        Public Sub BindTo(ByVal Row As DataRow, ByVal FieldName As String)
            ' Cleared first so the FromString call below does not write the loaded value back into
            ' a previously bound row. The new binding takes effect only after loading.
            BoundFieldName = String.Empty
            ' A DBNull field loads as an empty code, and Changed is still raised through
            ' FromString.
            If IsDBNull(Row(FieldName)) = False Then
                FromString(Row(FieldName))
            Else
                FromString(String.Empty)
            End If

            BoundFieldName = FieldName
            Me.Row = Row
        End Sub

        ''' <summary>
        ''' Every change from FromString ends here. The normalized value is copied into the bound
        ''' column before Changed is raised, so handlers see the row already updated.
        ''' </summary>
        Public Sub DoChanged(ByVal e As EventArgs)
            If BoundFieldName <> "" Then
                Row(BoundFieldName) = ToString()
            End If

            RaiseEvent Changed(Me, e)
        End Sub

        Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

    End Class

End Namespace
