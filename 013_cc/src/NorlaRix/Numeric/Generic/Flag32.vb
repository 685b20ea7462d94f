' Holds up to 32 on/off flags in one Integer, addressed by a position of type T, which is an
' integer or an enum whose values serve as positions. Each change of the stored number goes
' through Value, which raises Changed. Digits turns the first MaxFlags positions into a string of
' 0 and 1 and back. ShortField packs that string further by writing runs of zeros as single
' digits. Setting Digits clears the flags, sets them one by one with Changed held back, and then
' raises Changed once.
Option Compare Text

Namespace NorlaRix.Numeric.Generic
    ''' <summary>
    ''' A set of up to 32 bool values.
    ''' </summary>
    Public Class Flag32(Of T)

        ''' <summary>
        ''' Creates a new flag set.
        ''' </summary>
        Public Sub New()
            Fill()
        End Sub

        ''' <summary>
        ''' Creates a new flag set and fills it.
        ''' </summary>
        Public Sub New(ByVal Value As Integer)
            Fill()
            ' mValue starts at 0, so Changed is raised here only for a nonzero value, before any
            ' handler can be attached.
            Me.Value = Value
        End Sub

        Private mValue As Integer

        ''' <summary>
        ''' Sets or gets flags as number.
        ''' </summary>
        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal Value As Integer)
                ' Assigning the same number again raises nothing.
                If mValue <> Value Then
                    mValue = Value
                    DoChanged(New EventArgs)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets or gets a flag.
        ''' </summary>
        ''' <param name="Index">0 .. 31</param>
        Default Public Overridable Property Flag(ByVal Index As T) As Boolean
            Get
                ' Enum positions go through their numeric value, so an enum member with value 3
                ' reads bit 3.
                Dim i As Integer = Convert.ToInt32(Index)
                Select Case i
                    Case 0 To 31
                        Dim n As UInteger
                        ' The mask is a UInteger, so Value And n is done as Long and bit 31 works.
                        ' With Value = -1 and i = 31, n is 2147483648 and the And gives the same,
                        ' so the flag is on.
                        n = Math.Pow(2, i)
                        Return (Value And n) = n
                    Case Else
                        Throw New Exception("Index out of bounds: " & Index.ToString & " not in 0..31")
                End Select
            End Get
            Set(ByVal Value As Boolean)
                Dim i As Integer = Convert.ToInt32(Index)
                Select Case i
                    Case 0 To 31
                        If Value Then
                            ' 1 << 31 is the sign bit, so setting flag 31 makes Value negative.
                            ' Each set goes through Value and raises Changed unless the Digits
                            ' setter is running.
                            Me.Value = Me.Value Or (1 << i)
                        Else
                            Me.Value = Me.Value And (Not (1 << i))
                        End If
                    Case Else
                        Throw New Exception("Index out of bounds: " & Index.ToString & " not in 0..31")
                End Select
            End Set
        End Property

        ''' <summary>
        ''' All off. 
        ''' </summary>
        Public Sub Clear()
            Value = 0
        End Sub

        ''' <summary>
        ''' All on.
        ''' </summary>
        Public Sub SetAll()
            Value = -1
        End Sub

        Private mMaxFlags As Integer

        Private Sub Fill()
            ' For an enum T, its member count becomes MaxFlags. When that count is over 32, the
            ' setter ignores it and MaxFlags stays 0, so Digits and ToText then cover no
            ' positions.
            If GetType(T).IsEnum Then
                MaxFlags = Cln.[Enum].[To](Of T)().Length
            Else
                MaxFlags = 32
            End If
        End Sub

        ''' <summary>
        ''' Sets count of expected flags.
        ''' </summary>
        Public Property MaxFlags() As Integer
            Get
                Return mMaxFlags
            End Get
            Set(ByVal Value As Integer)
                ' Counts above 32 are ignored and the previous count stays.
                If Value <= 32 Then
                    mMaxFlags = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets a value from a string of 0 and 1.
        ''' </summary>
        ''' <param name="Value">0 and 1</param>
        Public Sub FromString(ByVal Value As String)
            Digits = Value
        End Sub

        ''' <summary>
        ''' Gets all checked values in the form of 0 and 1.
        ''' </summary>
        ''' <returns>All values</returns>
        Public Overrides Function ToString() As String
            Return Digits
        End Function

        Private Property Digits() As String
            Get
                Dim Index As T
                Dim str As String
                str = ""
                ' Position 0 comes first: Value = 5 with MaxFlags 32 gives "101" followed by 29
                ' zeros.
                For i As Short = 0 To MaxFlags - 1
                    ' Each position is converted to T before it is passed to Flag.
                    Index = Convert.ChangeType(i, GetType(Integer))
                    If Me.Flag(Index) Then
                        str &= "1"
                    Else
                        str &= "0"
                    End If
                Next
                Return str
            End Get
            Set(ByVal Value As String)
                ' OnSetDigit keeps each single-flag set from raising Changed; Finally resets it
                ' even when a set throws.
                OnSetDigit = True
                Try
                    Clear()
                    ' Any character other than "1" leaves its flag off. A string longer than 32
                    ' characters makes Flag throw at position 32 after bits 0 to 31 are set, and
                    ' Changed is then not raised.
                    If Value > "" Then
                        For i As Short = 0 To Value.Length - 1
                            Me.Flag(Convert.ChangeType(i, GetType(Integer))) = Value.Substring(i, 1) = "1"
                        Next
                    End If
                Finally
                    OnSetDigit = False
                End Try
                ' One Changed for the whole string, raised even when the flags end up as before.
                DoChanged(New EventArgs)
            End Set
        End Property

        Private OnSetDigit As Boolean

        ''' <summary>
        ''' Public, so other code can raise Changed too. Handler exceptions are caught and passed to
        ''' [Do].Msg.
        ''' </summary>
        Public Sub DoChanged(ByVal e As EventArgs)
            Try
                If Not OnSetDigit Then
                    RaiseEvent Changed(Me, e)
                End If
            Catch ex As Exception
                [Do].Msg("BoolFlag32", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Gets used flags as string.
        ''' </summary>
        Public ReadOnly Property ShortDigits() As String
            Get
                ' Trailing zeros are dropped, so the string ends at the highest set flag and is
                ' empty when none is set.
                Return Digits.TrimEnd("0")
            End Get
        End Property

        ''' <summary>
        ''' Sets or gets the FLAG32 string value.
        ''' </summary>
        Public Property ShortField() As String
            Get
                Dim Data As String
                ' The leading "1" keeps leading zeros from being trimmed, so only zeros after the
                ' highest set flag go. The sentinel is cut off next.
                Data = ("1" & Digits).Trim("0"c)
                Dim len As Integer
                len = Data.Length
                If len > 1 Then
                    Data = Data.Substring(1, len - 1)
                    Dim Result As String
                    Result = ""
                    Dim n As Short
                    ' A single zero is written as "0", a run of 2 to 8 zeros as its length, and
                    ' every 9 zeros as "9" with the count restarting. Flags 2 and 9 set give the
                    ' Digits "0010000001" and the result "2161".
                    For i As Short = 0 To CShort(len - 2)
                        If Data.Substring(i, 1) = "0" Then
                            n += 1
                            If n = 9 Then
                                Result &= "9"
                                n = 0
                            End If
                        Else
                            If n Then
                                If n = 1 Then
                                    Result &= "0"
                                Else
                                    Result &= n.ToString()
                                End If
                            End If
                            n = 0
                            Result &= "1"
                        End If
                    Next
                    Return Result
                Else
                    ' No flag set gives an empty string.
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                Dim s As String
                s = ""
                If Value > "" Then
                    For i As Short = 0 To CShort(Value.Length - 1)
                        Dim c As String
                        c = Value.Substring(i, 1)
                        ' Both "0" and "1" are copied, so plain Digits text is accepted too. A
                        ' digit 2 to 9 becomes that many zeros, and Val of any other character
                        ' gives 0, adding nothing. "2161" becomes "0010000001".
                        Select Case c
                            Case "0", "1"
                                s &= c
                            Case Else
                                s &= New String("0", Val(c))
                        End Select
                    Next
                End If
                ' Digits clears all flags first and raises Changed once.
                Digits = s
            End Set
        End Property

        ''' <summary>
        ''' Formats the flag list as a comma-separated list of flag names, or as digits if T is not an enum.
        ''' </summary>
        Public Function ToText() As String
            Dim Result As String
            ' For an enum T, the set positions from 0 to MaxFlags - 1 are converted to T, named
            ' with ToString and joined by ", ". For other types the result is the Digits string.
            If GetType(T).IsEnum Then
                Dim Index As T
                Result = ""
                For i As Short = 0 To MaxFlags - 1
                    Index = Convert.ChangeType(i, GetType(Integer))
                    If Me.Flag(Index) Then
                        If Result > "" Then
                            Result &= ", " & Index.ToString
                        Else
                            Result &= Index.ToString
                        End If
                    End If
                Next
                Return Result
            Else
                Return Digits
            End If
        End Function

        ''' <summary>Fired if Flag changed.</summary>
        Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)
    End Class
End Namespace
