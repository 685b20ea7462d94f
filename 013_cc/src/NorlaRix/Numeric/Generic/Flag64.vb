Option Compare Text
Imports System.Runtime.InteropServices

Namespace NorlaRix.Numeric.Generic
    ''' <summary>
    ''' Holds up to 64 on/off flags addressed by T, packed into two 32-bit integers: flags 0..31
    ''' live in mInt1 and flags 32..63 in mInt2. When T is an enum, its members are converted to
    ''' numbers and used as bit positions.
    ''' </summary>
    Public Class Flag64(Of T)

        ''' <summary>
        ''' Upper bound used by Digits, ToString and ToText when they list flags; Flag itself
        ''' accepts any index 0..63 whatever this says.
        ''' </summary>
        Private mMaxFlags As Integer

        Private mInt1 As Integer
        Private mInt2 As Integer
        ''' <summary>
        ''' Base of the Value split, Value = MaxM1 * Int1 + Int2; 4294967295 is 2^32 − 1.
        ''' </summary>
        Private MaxM1 As Long = 4294967295
        ''' <summary>
        ''' True only while Digits is being assigned; DoChanged checks it so Changed is not raised
        ''' in the middle of applying a string.
        ''' </summary>
        Private OnSetDigit As Boolean
        Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
            Call Fill()
        End Sub
        Public Sub New(ByVal Value As Integer)
            Call Fill()
            Me.Value = Value
        End Sub

        ''' <summary>
        ''' For an enum T the flag count becomes the Length of what Cln.[Enum].[To](Of T)() returns;
        ''' any other T gets all 64. The count goes through MaxFlags, so a count above 64 is ignored
        ''' and the previous value (0 on a new object) stays.
        ''' </summary>
        Private Sub Fill()
            If GetType(T).IsEnum Then
                Me.MaxFlags = Cln.[Enum].[To](Of T)().Length
            Else
                Me.MaxFlags = 64
            End If

        End Sub

        Public Property MaxFlags() As Integer
            Get
                Return mMaxFlags
            End Get
            Set(ByVal value As Integer)
                ' Values over 64 are dropped silently; there is no lower bound, and a count of 0
                ' or less makes Digits return an empty string.
                If value <= 64 Then
                    mMaxFlags = value
                End If
            End Set
        End Property

        Private Property Int1() As Integer
            Get
                Return mInt1
            End Get
            Set(ByVal value As Integer)
                mInt1 = value
            End Set
        End Property
        Private Property Int2() As Integer
            Get
                Return mInt2
            End Get
            Set(ByVal value As Integer)
                mInt2 = value
            End Set
        End Property
        ''' <summary>
        ''' Combines the halves as MaxM1 * Int1 + Int2; e.g. Int1 = 1 and Int2 = 5 give 4294967300.
        ''' </summary>
        Public Property Value() As Long
            Get
                Return MaxM1 * Me.Int1 + Me.Int2
            End Get
            Set(ByVal value As Long)
                ' Splits by remainder and quotient: 4294967300 Mod 4294967295 = 5 goes to Int2,
                ' and the remaining 4294967295 divided by MaxM1 gives 1 for Int1; both parts are
                ' narrowed to Integer on assignment.
                Me.Int2 = value Mod MaxM1
                value = value - Me.Int2
                Me.Int1 = value / MaxM1
            End Set
        End Property

        Default Public Overridable Property Flag(ByVal Index As T) As Boolean
            Get
                ' Convert.ToInt32 turns an enum member or an integer into the bit position;
                ' positions outside 0..63 throw.
                Dim I As Integer = Convert.ToInt32(Index)

                Select Case I
                    Case 0 To 31
                        Dim V As UInt32 = 2 ^ I
                        Return (Me.Int1 And V) = V

                    Case 32 To 63
                        ' High flags use the same mask test on Int2 after the index is shifted
                        ' down by 32, so flag 40 tests bit 8 of Int2.
                        I = I - 32 : Dim V As UInt32 = 2 ^ I
                        Return (Me.Int2 And V) = V

                    Case Else
                        Throw New Exception("Index out of bounds " & Index.ToString & "not in 0..63")

                End Select
            End Get
            Set(ByVal value As Boolean)

                Dim I As Integer = Convert.ToInt32(Index)
                Select Case I
                    Case 0 To 31
                        If value = True Then
                            Me.Int1 = Me.Int1 Or 1 << I
                        Else
                            ' And Not clears only this bit and keeps all others.
                            Me.Int1 = Me.Int1 And Not (1 << I)
                        End If

                    Case 32 To 63
                        I = I - 32
                        If value = True Then
                            Me.Int2 = Me.Int2 Or 1 << I
                        Else
                            Me.Int2 = Me.Int2 And Not (1 << I)
                        End If


                    Case Else
                        Throw New Exception("Index out of bounds " & Index.ToString & "not in 0..63")

                End Select


            End Set
        End Property
        Public Sub Clear()
            Me.Int1 = 0
            Me.Int2 = 0
        End Sub

        Public Sub SetAll()
            ' -1 has all 32 bits on, so every index 0..63 is set whatever MaxFlags says; neither
            ' Clear nor SetAll raises Changed.
            Me.Int1 = -1
            Me.Int2 = -1
        End Sub

        Private Property Digits() As String
            Get
                Dim Result As String = ""
                ' One character per index 0..MaxFlags−1, index 0 first: "1" when set, "0" when
                ' clear; flags 1 and 3 with MaxFlags 4 give "0101".
                For N As Short = 0 To Me.MaxFlags - 1
                    If Me.Flag(Convert.ChangeType(N, GetType(Integer))) Then Result = Result & "1" Else Result = Result & "0"
                Next
                Return Result
            End Get
            Set(ByVal value As String)
                OnSetDigit = True
                ' If Flag throws, the Finally still resets OnSetDigit, but DoChanged below is
                ' skipped and any flags already applied stay set.
                Try
                    ' Starts from all flags off, so any character other than "1" leaves its flag
                    ' clear; a string shorter than MaxFlags leaves the rest off, and a 65th
                    ' character reaches index 64 and throws.
                    Me.Clear()
                    If value > String.Empty Then
                        ' TrimEnd removes trailing whitespace only, so inner characters keep their
                        ' positions.
                        value = value.TrimEnd
                        For N As Short = 0 To value.Length - 1
                            If N = 42 Then N = N
                            Me.Flag(Convert.ChangeType(N, GetType(Integer))) = (value.Substring(N, 1) = "1")
                            If N > 10 Then
                                If Me.Flag(Convert.ChangeType(10, GetType(Integer))) = False Then N = N

                            End If
                        Next

                    End If
                Finally
                    OnSetDigit = False
                End Try
                ' Raised once, after the whole string is applied, because OnSetDigit is False
                ' again by this point.
                Me.DoChanged(New EventArgs)
            End Set
        End Property
        ''' <summary>
        ''' Does nothing while a Digits assignment is in progress; exceptions from Changed handlers
        ''' are caught and passed to [Do].Msg together with the text "BoolFlag64".
        ''' </summary>
        Public Sub DoChanged(ByVal e As EventArgs)
            Try
                If OnSetDigit Then Return
                RaiseEvent Changed(Me, e)
            Catch Ex As Exception
                Call [Do].Msg("BoolFlag64", Ex)
            End Try
        End Sub

        Public Sub FromString(ByVal Value As String)
            Digits = Value
        End Sub

        Public Overrides Function ToString() As String
            Return Digits
        End Function

        Public ReadOnly Property ShortDigits() As String
            Get
                ' Digits without trailing zeros, so "0100" becomes "01" and a value with no flags
                ' set gives "".
                Return Me.Digits.TrimEnd(CChar("0"))
            End Get
        End Property

        Public Property ShortField() As String
            Get
                Dim Result As String
                ' The leading "1" stops Trim from cutting leading zeros, so only trailing zeros
                ' go; the guard is removed again below. Digits "0001010000" becomes "1000101" here
                ' and "000101" after the Substring.
                Dim TrimmedDigints As String = ("1" & Digits).Trim(CChar("0"))
                Dim L As Integer = TrimmedDigints.Length
                If L > 1 Then
                    TrimmedDigints = TrimmedDigints.Substring(1, L - 1)
                    Dim Zeros As Short
                    Result = ""
                    ' Run-length encodes the zeros: a single zero is written as "0", runs of 2..8
                    ' as their count digit, and every ninth zero emits "9" and restarts the count;
                    ' each "1" is copied. "000101" encodes to "3101", and ten zeros followed by
                    ' "1" encode to "901". No run is left unwritten at the end, because trailing
                    ' zeros were trimmed.
                    For N As Short = 0 To L - 2
                        If TrimmedDigints.Substring(N, 1) = "0" Then
                            Zeros += 1
                            If Zeros = 9 Then Result = Result & "9" : Zeros = 0

                        Else
                            If Not Zeros = 0 Then
                                If Zeros = 1 Then
                                    Result = Result & "0"
                                Else
                                    Result = Result & Zeros.ToString
                                End If
                            End If
                            Zeros = 0
                            Result = Result & "1"

                        End If
                    Next
                Else
                    ' Also reached when no flag is set, because the trimmed text is then just the
                    ' guard "1".
                    Result = String.Empty
                End If
                Return Result
            End Get
            Set(ByVal value As String)
                ' Decodes the ShortField format: "0" and "1" are copied, and any other character
                ' becomes Val(f) zeros. So "3101" rebuilds "000101", and a letter adds nothing
                ' because Val gives 0. The result is applied through Digits, which clears first
                ' and raises Changed once.
                Dim L As String = ""
                If value > "" Then
                    For N As Short = 0 To value.Length - 1
                        Dim f As String = value.Substring(N, 1)
                        Select Case f
                            Case "0", "1"
                                L = L & f
                            Case Else
                                L = L & New String("0", Val(f))
                        End Select
                    Next
                End If
                Digits = L
            End Set
        End Property
        Public Function ToText() As String
            ' For an enum T, each set index is converted to T and its ToString text is joined with
            ' ", "; any other T falls back to the Digits string.
            If GetType(T).IsEnum Then
                Dim Result As String = ""
                For N As Short = 0 To Me.MaxFlags - 1
                    Dim E As T = Convert.ChangeType(N, GetType(Integer))
                    If Me.Flag(E) Then
                        If Result > "" Then
                            Result = Result & ", " & E.ToString
                        Else
                            Result = Result & E.ToString
                        End If
                    End If
                Next
                Return Result
            Else
                Return Digits

            End If
        End Function
    End Class
End Namespace
