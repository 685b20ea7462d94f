Option Compare Text

Namespace NorlaRix.Numeric
    ''' <summary>
    ''' A set of up to 64 bool values.
    ''' </summary>
    Public Class Flag64

        ''' <summary>
        ''' When Box is set, every change of Int1 or Int2 writes ShortField into the box field
        ''' FieldName.
        ''' </summary>
        Friend Box As Data.DataBox
        Friend FieldName As String

        ''' <summary>
        ''' Creates a new flag set.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates a new flag set and fills it.
        ''' </summary>
        Public Sub New(ByVal Value As Long)
            Me.Value = Value
        End Sub

        Friend Sub New(ByVal Box As Data.DataBox, ByVal FieldName As String)
            ' ShortField is loaded before Box is assigned, so loading does not write back to the
            ' box.
            ShortField = Box.TextValue(FieldName)
            Me.Box = Box
            Me.FieldName = FieldName
        End Sub

        Private mInt1 As Int32
        ''' <summary>
        ''' 4294967295, that is 2^32 - 1, not 2^32.
        ''' </summary>
        Private MaxM1 As Long = &HFFFFFFFFL

        ''' <summary>
        ''' Holds flags 0..31, while Int2 holds flags 32..63.
        ''' </summary>
        Private Property Int1() As Int32
            Get
                Return mInt1
            End Get
            Set(ByVal Value As Int32)
                mInt1 = Value
                If Not IsNothing(Box) Then
                    Box.TextValue(FieldName) = ShortField
                End If
            End Set
        End Property

        Private mInt2 As Int32

        Private Property Int2() As Int32
            Get
                Return mInt2
            End Get
            Set(ByVal Value As Int32)
                mInt2 = Value
                If Not IsNothing(Box) Then
                    Box.TextValue(FieldName) = ShortField
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets or gets flags as number.
        ''' </summary>
        Public Property Value() As Long
            Get
                ' Int1 gives bits 0..31 and Int2 bits 32..63, so this is the bit pattern of the
                ' flags. Int1 = 1 and Int2 = 0 give 1.
                Return (CLng(Int2) << 32) Or (CLng(Int1) And MaxM1)
            End Get
            Set(ByVal Value As Long)
                ' Int2 is set first, so with a box the field is written twice, the first time with
                ' the old Int1. Int2 takes the high 32 bits and Int1 the low 32 bits.
                Int2 = CInt(Value >> 32)
                ' The low 32 bits are sign-extended so that they fit Int1 when bit 31 is on.
                Int1 = CInt(((Value And MaxM1) Xor &H80000000L) - &H80000000L)
            End Set
        End Property

        ''' <summary>
        ''' Sets or gets a flag.
        ''' </summary>
        ''' <param name="Index">0 .. 63</param>
        Default Public Overridable Property Flag(ByVal Index As Integer) As Boolean
            Get
                Select Case Index
                    Case 0 To 31
                        Dim n As UInteger
                        n = Math.Pow(2, Index)
                        Return (Int1 And n) = n
                    Case 32 To 63
                        Index -= 32
                        Dim n As UInteger
                        n = Math.Pow(2, Index)
                        Return (Int2 And n) = n
                    Case Else
                        Throw New Exception("Index out of bounds " & Index.ToString() & "not in 0..63")
                End Select
            End Get
            Set(ByVal Value As Boolean)
                Select Case Index
                    Case 0 To 31
                        If Value Then
                            ' Goes through the Int1 property so each flag change updates the box.
                            Me.Int1 = Me.Int1 Or (1 << Index)
                        Else
                            Me.Int1 = Me.Int1 And (Not (1 << Index))
                        End If
                    Case 32 To 63
                        Index -= 32
                        If Value Then
                            Me.Int2 = Me.Int2 Or (1 << Index)
                        Else
                            Me.Int2 = Me.Int2 And (Not (1 << Index))
                        End If
                    Case Else
                        Throw New Exception("Index out of bounds " & Index.ToString() & "not in 0..63")
                End Select
            End Set
        End Property

        ''' <summary>
        ''' All off. 
        ''' </summary>
        Public Sub Clear()
            Int1 = 0
            Int2 = 0
        End Sub

        ''' <summary>
        ''' All on.
        ''' </summary>
        Public Sub SetAll()
            Int1 = -1
            Int2 = -1
        End Sub

        ''' <summary>
        ''' Sets a value from a string of 0 and 1.
        ''' </summary>
        ''' <param name="Value">0 and 1</param>
        Public Sub FromString(ByVal Value As String)
            Digits = Value
        End Sub

        ''' <summary>
        ''' Gets all values as string of 0 and 1.
        ''' </summary>
        Public Sub ToSring(ByVal Value As String)
            Value = Digits
        End Sub

        Friend Property Digits() As String
            Get
                Dim Result As String = ""
                For i As Short = 0 To 63
                    Dim Index As Object
                    Index = i
                    If Me.Flag(Index) Then
                        Result &= "1"
                    Else
                        Result &= "0"
                    End If
                Next
                Return Result
            End Get
            Set(ByVal Value As String)
                ' Clearing first leaves flags beyond the string off. Any character other than "1"
                ' clears its flag, and more than 64 characters throw.
                Clear()
                If Value > "" Then
                    For i As Short = 0 To Value.Length - 1
                        Me.Flag(i) = Value.Substring(i, 1) = "1"
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets used flags as string.
        ''' </summary>
        Public ReadOnly Property ShortDigits() As String
            Get
                ' Trailing off flags are dropped, so flags 0 and 2 give "101".
                Return Digits.TrimEnd("0")
            End Get
        End Property

        ''' <summary>
        ''' Sets or gets the FLAG64 string value.
        ''' </summary>
        Public Property ShortField() As String
            Get
                Dim Data As String
                ' The leading "1" keeps Trim from removing leading zeros, so only trailing zeros
                ' go, and the "1" is cut off below. All flags off give an empty string.
                Data = ("1" & Digits).Trim("0"c)
                Dim len As Integer
                len = Data.Length
                If len > 1 Then
                    Data = Data.Substring(1, len - 1)
                    Dim Result As String
                    Result = ""
                    Dim n As Short
                    For i As Short = 0 To CShort(len - 2)
                        If Data.Substring(i, 1) = "0" Then
                            n += 1
                            ' Each run of zeros becomes one digit: a single zero as "0", 2 to 8
                            ' zeros as their count, and every 9 zeros as "9" at once. Digits
                            ' "1001" give "121", and "1", ten zeros, "1" give "1901".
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
                        Select Case c
                            Case "0", "1"
                                s &= c
                            Case Else
                                ' Val turns "2".."9" into that many zeros. Other characters give 0
                                ' and add nothing.
                                s &= New String("0", Val(c))
                        End Select
                    Next
                End If
                Digits = s
            End Set
        End Property

        ''' <summary>
        ''' Gets all checked values to a string.
        ''' </summary>
        ''' <returns>String of checked values</returns>
        Public Overrides Function ToString() As String
            Dim str As String = ""
            For i As Short = 0 To 63
                If Me.Flag(i) Then
                    str &= "1"
                Else
                    str &= "0"
                End If
            Next
            Return str
        End Function

    End Class
End Namespace
