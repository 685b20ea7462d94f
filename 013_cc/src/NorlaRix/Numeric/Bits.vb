Namespace NorlaRix.Numeric
    ''' <summary>
    ''' One check box represents the 32 bit of an Integer. It should not be used as Integer. To determine the value of a check of a bit n you write If Box.Bit(n).
    ''' </summary>
    Public Class Bits

        ''' <summary>
        ''' Gets value of bit list or sets for external use.
        ''' </summary>
        Public Value As Integer

        ''' <summary>
        ''' Creates a bit list.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates a bit list and fills it.
        ''' </summary>
        ''' <param name="Value">The content.</param>
        Public Sub New(ByVal Value As Integer)
            Me.Value = Value
        End Sub

        ''' <summary>
        ''' Determines whether a bit is set.
        ''' </summary>
        ''' <param name="Value">An Integer of bits</param>
        ''' <param name="BitNum">0 .. 31</param>
        ''' <returns>True Or False</returns>
        ''' <remarks>
        ''' Dim B As Boolean
        ''' B = CheckBox.IsBit(ValueOfCheckBox, 0)
        ''' </remarks>
        Public Shared Function IsBit(ByVal Value As Integer, ByVal BitNum As Integer) As Boolean
            Select Case BitNum
                Case 0 To 31
                    Dim n As UInteger
                    ' n is a UInteger, so bit 31 gives 2147483648. The And widens to Long and a
                    ' negative Value sign-extends, so bit 31 of -1 tests True.
                    n = Math.Pow(2, BitNum)
                    Return (Value And n) = n
                Case Else
                    Throw New Exception("Index out of bounds " & BitNum.ToString & "not in 0..31")
            End Select
        End Function

        ''' <summary>
        ''' Set a bit.
        ''' </summary>
        ''' <param name="Value">An Integer of bits</param>
        ''' <param name="BitNum">0 .. 31</param>
        ''' <returns>Bit is on</returns>
        ''' <remarks>
        ''' Dim i As Int32
        ''' i = CheckBox.SetBitOn(i, 0)
        ''' </remarks>
        Public Shared Function SetBitOn(ByVal Value As Integer, ByVal BitNum As Integer) As Integer
            Select Case BitNum
                Case 0 To 31
                    ' Bit 31 gives 1 << 31 = Integer.MinValue, which sets the sign bit.
                    Return Value Or (1 << BitNum)
                Case Else
                    Throw New Exception("Index out of bounds " & BitNum.ToString & "not in 0..31")
            End Select
        End Function

        ''' <summary>
        ''' Clears a bit.
        ''' </summary>
        ''' <param name="Value">An Integer of bits</param>
        ''' <remarks>
        ''' Dim i As Integer
        ''' i = CheckBox.SetBitOff(i, 15)
        ''' </remarks>
        Public Shared Function SetBitOff(ByVal Value As Integer, ByVal BitNum As Integer) As Integer
            Select Case BitNum
                Case 0 To 31
                    Return Value And (Not (1 << BitNum))
                Case Else
                    Throw New Exception("Index out of bounds " & BitNum.ToString & "not in 0..31")
            End Select
        End Function

        ''' <summary>
        ''' Sets or gets a bit
        ''' </summary>
        ''' <param name="Index">0 .. 31</param>
        ''' <returns>Bit is on or off</returns>
        Default Public Property Bit(ByVal Index As Integer) As Boolean
            Get
                Select Case Index
                    Case 0 To 31
                        Dim n As UInteger
                        n = Math.Pow(2, Index)
                        Return (Value And n) = n
                    Case Else
                        Throw New Exception("Index out of bounds " & Index.ToString & "not in 0..31")
                End Select
            End Get
            Set(ByVal Value As Boolean)
                Select Case Index
                    Case 0 To 31
                        If Value Then
                            ' The parameter Value hides the field, so the field needs Me.
                            Me.Value = Me.Value Or (1 << Index)
                        Else
                            Me.Value = Me.Value And (Not (1 << Index))
                        End If
                    Case Else
                        Throw New Exception("Index out of bounds " & Index.ToString & "not in 0..31")
                End Select
            End Set
        End Property


        ''' <summary>
        ''' All off.
        ''' </summary>
        ''' <remarks>
        ''' CheckBox.Clear()
        ''' </remarks>
        Public Sub Clear()
            Value = 0
        End Sub

        ''' <summary>
        ''' All on.
        ''' </summary>
        ''' <remarks>
        ''' CheckBox.SetAll()
        ''' </remarks>
        Public Sub SetAll()
            ' -1 has all 32 bits set.
            Value = -1
        End Sub

        ''' <summary>
        ''' Gets bit list as a string.
        ''' </summary>
        ''' <returns>Binary format fill with 32 digits</returns>
        ''' <remarks>Dim s As String
        ''' s = CheckBox.ToString()
        ''' </remarks>
        Public Overrides Function ToString() As String
            Dim s As String = ""
            ' Bit 0 is written first, so the string reads opposite to usual binary. Value 5 gives
            ' "101" followed by 29 zeros.
            For i As Short = 0 To 31
                If Me.Bit(i) Then
                    s &= "1"
                Else
                    s &= "0"
                End If
            Next
            Return s
        End Function

    End Class
End Namespace
