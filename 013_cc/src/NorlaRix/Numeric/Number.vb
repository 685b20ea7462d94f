Option Compare Text
Imports System.CodeDom.Compiler
Imports System.Reflection


Namespace NorlaRix.Numeric

    ''' <summary>
    ''' Shared numeric helpers; the text conversions swap the separator from
    ''' Text.Number.DecimalSeparator for "." and back.
    ''' </summary>
    Public Class Number

        ''' <summary>
        ''' Both bounds are inclusive: IsInRange(5, 1, 5) is True.
        ''' </summary>
        Public Shared Function IsInRange(ByVal Value As Long, ByVal MinValue As Long, ByVal MaxValue As Long) As Boolean
            Return Not Value < MinValue AndAlso Not Value > MaxValue
        End Function
        Public Shared Function IsInRange(ByVal Value As Double, ByVal MinValue As Double, ByVal MaxValue As Double) As Boolean
            ' Also inclusive; a NaN Value fails both comparisons and gives False.
            Return Value >= MinValue AndAlso Value <= MaxValue
        End Function
        Public Shared Function DblToString(ByVal Number As Double) As String
            ' Format "0" shows no decimals, so 2.7 gives "3".
            Return Number.ToString("0")
        End Function
        ''' <summary>
        ''' Converts a string into a decimal
        ''' </summary>
        Public Shared Function FromText(ByVal Value As String) As Decimal
            Dim Result As Decimal
            ' Empty or Nothing input returns 0.
            If Value = "" Then Return Result
            ' Val reads only "." as a decimal point and stops at the first character it cannot
            ' read, so the local separator is swapped first: with "," as separator, "12,5" becomes
            ' "12.5" and yields 12.5.
            Value = Value.Replace(Text.Number.DecimalSeparator, ".")
            Result = Val(Value)
            Return Result
        End Function
        ''' <summary>
        ''' Decimal to string
        ''' </summary>
        Public Overloads Shared Function ToText(ByVal Value As Decimal) As String
            ' Formats with ToString and then replaces the Text.Number separator with "."; when
            ' that separator is ",", the text "1234,5" comes out as "1234.5", which FromText and
            ' Val read back.
            Return Value.ToString().Replace(Text.Number.DecimalSeparator, ".")
        End Function

        ''' <summary>
        ''' Double to String
        ''' </summary>
        Public Overloads Shared Function ToText(ByVal Value As Double) As String
            Return Value.ToString().Replace(Text.Number.DecimalSeparator, ".")
        End Function
        ''' <summary>
        ''' Replace localseparator with "." 
        ''' </summary>
        Public Overloads Shared Function ToText(ByVal Value As String) As String
            Return Value.Replace(Text.Number.DecimalSeparator, ".")
        End Function


        Public Shared Function Higher(ByVal Value1 As Integer, ByVal value2 As Integer) As Integer

            If Value1 > value2 Then Return Value1
            Return value2

        End Function

        Public Shared Function Lower(ByVal Value1 As Integer, ByVal value2 As Integer) As Integer

            If Value1 > value2 Then Return value2
            Return Value1
        End Function
        ''' <summary>
        ''' Rounds and Decimal depending on Decimals
        ''' </summary>
        Public Shared Function Round(ByVal Value As Double, ByVal Decimals As Int16) As Double
            ' AwayFromZero moves midpoints outward: Round(2.5, 0) gives 3 and Round(-2.5, 0) gives
            ' −3, where the default rounding would give 2 and −2. Math.Round throws
            ' ArgumentOutOfRangeException when Decimals is outside 0..15.
            Return System.Math.Round(Value, Decimals, MidpointRounding.AwayFromZero)
        End Function
        ''' <summary>
        ''' Returns a uniq Id-number
        ''' </summary>
        Public Shared Function NewIdNum() As Long
            ' Builds the id as text from one random digit, the last 8 digits of Now.Ticks and 8
            ' digits from a second clock reading; Val then turns the joined text into a number.
            ' The Ticks text needs at least 8 characters.
            Dim S As String = Now.Ticks.ToString
            S = S.Substring(S.Length - 8, 8)

            ' Rnd() * 10 lies in [0, 10) and CInt rounds it to 0..10; 0 becomes "1" so the id
            ' never starts with zero, while 10 adds an extra digit.
            Dim RndDigit As String = CStr(CInt(Rnd() * 10))
            If RndDigit = "0" Then RndDigit = "1"

            ' Blocks the thread for at least one millisecond before the second reading.
            System.Threading.Thread.Sleep(1)
            Dim L As String = (My.Computer.Clock.TickCount + Now.Ticks).ToString
            ' Takes the 8 characters that end 3 places before the end of TickCount + Ticks,
            ' skipping its last three digits; the text needs at least 11 characters.
            L = L.Substring(L.Length - 11, 8)

            ' The joined text has 17 digits, or 18 when the random part is "10"; both fit in a
            ' Long.
            Return Val(RndDigit & S & L)
        End Function

        Public Shared Function FromGuid(ByVal Value As Guid) As Long
            ' T is a 64-flag set indexed by plain integers; each of the 16 Guid bytes sets four of
            ' its flags.
            Dim T As New Generic.Flag64(Of Integer)
            Dim Bytes As Byte() = Value.ToByteArray()
            Dim f As Short

            Dim Number As Long
            ' For byte index f (0..15): flag f marks an even byte, f+16 a byte with remainder 1
            ' mod 3, f+32 a byte below 84 and f+48 a byte above 168, so the four groups of 16
            ' cover all 64 flags. A byte of 200 at index 0 sets only flags 0 and 48.
            For Each B As Byte In Bytes
                T(f + 0) = (B Mod 2 = 0)
                T(f + 16) = (B Mod 3 = 1)
                T(f + 32) = (B < 84)
                T(f + 48) = (B > 168)

                ' f is incremented first, so the weight uses the 1-based position and each byte
                ' adds B * (f² + 1). A byte of 200 at position 1 adds 400, and all 16 bytes
                ' together add at most 255 * 1512 = 385560.
                f = f + 1
                Number = Number + B * (f ^ 2)
                Number = Number + B
            Next
            ' The flags enter through Flag64.Value, MaxM1 * Int1 + Int2, where Int1 holds flags
            ' 0..31 and Int2 holds flags 32..63.
            Return Number + T.Value
        End Function

        Public Shared Function FromGuidAx(ByVal Value As Guid) As Long
            ' S is the decimal text of FromGuid, sign included.
            Dim S As String = FromGuid(Value).ToString
            Dim A2 As String = S.ToString
            Dim L As Int16 = A2.Length

            ' Text of up to 14 characters is returned as is. Longer text is folded by adding its
            ' first 13 and last 13 characters as numbers: "123456789012345" gives 1234567890123 +
            ' 3456789012345 = 4691356902468. The two pieces overlap when the text is shorter than
            ' 26 characters.
            If L <= 14 Then
                Return S
            Else
                Dim A1 As String = A2.Substring(0, 13)
                A2 = A2.Substring(L - 13)
                Return Val(A1) + Val(A2)
            End If

        End Function
        ''' <summary>
        ''' Checks whatever the Numeric is of a certain type
        ''' </summary>
        Public Shared Function IsNumeric(ByVal Type As Type) As Boolean
            ' Only these five types count; Single, Byte, UInt32 and the like give False, and so
            ' does Nothing.
            Return Type Is GetType(Decimal) OrElse
            Type Is GetType(Integer) OrElse
            Type Is GetType(Long) OrElse
            Type Is GetType(Int16) OrElse
            Type Is GetType(Double)
        End Function

        Public Shared Function DecimalSeparator() As String
            Return Text.Number.DecimalSeparator
        End Function
        Public Shared Function GroupSeparator() As String
            Return Text.Number.GroupSeparator
        End Function
        ''' <summary>
        ''' Count the numbers of decimals in a decimal
        ''' </summary>
        Public Shared Function GetNumOfDecsOf(ByVal Value As Decimal) As Int32
            Dim Result As Int32
            Dim ValueText As String = Value.ToString
            ' Counts the characters after the separator in the ToString text; Decimal keeps its
            ' scale, so 1.50D counts 2 when ToString uses that separator, and 3D counts 0 because
            ' no separator is found.
            Dim I As Int32 = ValueText.IndexOf(DecimalSeparator)
            If I > 0 Then Result = ValueText.Substring(I + 1).Length
            Return Result
        End Function
        ''' <summary>
        ''' Checks whatever number has more decimals then a certain size
        ''' </summary>
        Public Function HasMoreDecsThen(ByVal Value As Decimal, ByVal Decimals As Integer) As Boolean
            ' An instance member, so a Number object is needed; the answer comes from
            ' Has.MoreDecsThen.
            Return Has.MoreDecsThen(Value, Decimals)
        End Function

        Public Shared Function GetIntegerOf(ByVal Value As Decimal) As Integer
            Dim ValueText As String = Value.ToString
            Dim I As Integer = ValueText.IndexOf(DecimalSeparator)
            Dim Result As Integer
            ' Keeps only the text before the separator, so the fraction is cut rather than
            ' rounded: −3.7 gives −3. Text without a separator is read whole by Val.
            If I > 0 Then Result = Val(ValueText.Substring(0, I)) Else Result = Val(ValueText)
            Return Result
        End Function

        Public Shared Function GetValueOrOne(ByVal Value As Decimal) As Decimal
            ' Zero maps to 1; every other value passes through unchanged.
            If Value = 0 Then Return 1
            Return Value

        End Function
        ''' <summary>
        ''' Gives the number as text, or an empty string when it equals NotValue: ValueIfNot(0, 0)
        ''' gives "".
        ''' </summary>
        Public Shared Function ValueIfNot(ByVal ValueIs As Integer, ByVal NotValue As Integer) As String
            If Not ValueIs = NotValue Then
                Return ValueIs.ToString
            Else
                Return String.Empty
            End If
        End Function
        ''' <summary>
        ''' Checks whatever the two values sign is the same
        ''' </summary>
        Public Shared Function HasSameSign(ByVal Value1 As Decimal, ByVal Value2 As Decimal) As Boolean
            ' Zero matches either sign. Opposite signs pass none of the three tests and fall
            ' through to the Boolean default False: (3, −2) gives False and (0, −2) gives True.
            If Value1 = 0 OrElse Value2 = 0 Then Return True
            If Value1 > 0 AndAlso Value2 > 0 Then Return True
            If Value1 < 0 AndAlso Value2 < 0 Then Return True
        End Function

        Public Shared Sub SetSameSign(ByVal OfValue As Decimal, ByRef ToValue As Decimal)
            ' Only ToValue changes: OfValue −5 and ToValue 3 give −3; if either value is zero,
            ' nothing changes.
            If Not HasSameSign(OfValue, ToValue) Then
                ToValue = Decimal.Negate(ToValue)
            End If
        End Sub


    End Class

    Public Class IntegerCollection
        Inherits List(Of Integer)

        Public Sub SortAscending()
            Sort(New AscComparer)
        End Sub
        Public Sub SortDescending()
            Sort(New DescComparer)
        End Sub

        Public Overrides Function ToString() As String
            Dim Result As String = String.Empty
            For Each [Integer] As Integer In Me
                ' Result is passed to cc.Add.CommaValue together with each number's text;
                ' FromString reads text back by splitting on ",".
                cc.Add.CommaValue(Result, [Integer].ToString)
            Next
            Return Result
        End Function

        Public Sub FromString(ByVal Value As String)
            Me.Clear()
            If Value > String.Empty Then
                ' Empty pieces are skipped, so "1,,3" gives 1 and 3. Other pieces go through Val,
                ' so " " adds 0, "12abc" adds 12, and a fraction is rounded to Integer on Add.
                Dim Numbers() As String = Value.Split(CChar(","))
                For Each Number As String In Numbers
                    If Number > String.Empty Then
                        Me.Add(Val(Number))
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Plain numeric order; DescComparer below swaps the results to put the largest first.
        ''' </summary>
        Private Class AscComparer
            Implements System.Collections.Generic.IComparer(Of Integer)
            Public Function Compare(ByVal x As Integer, ByVal y As Integer) As Integer Implements System.Collections.Generic.IComparer(Of Integer).Compare
                If x > y Then Return 1
                If x < y Then Return -1
                Return 0
            End Function
        End Class

        Private Class DescComparer
            Implements System.Collections.Generic.IComparer(Of Integer)
            Public Function Compare(ByVal x As Integer, ByVal y As Integer) As Integer Implements System.Collections.Generic.IComparer(Of Integer).Compare
                If x > y Then Return -1
                If x < y Then Return 1
                Return 0
            End Function
        End Class
    End Class
    Public Class LongCollection
        Inherits List(Of Long)
        Public Sub SortAscending()
            Sort(New AscComparer)
        End Sub
        Public Sub SortDescending()
            Sort(New DescComparer)
        End Sub

        Public Overrides Function ToString() As String
            Dim Result As String = String.Empty
            For Each Number As Long In Me
                cc.Add.CommaValue(Result, Number.ToString)
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Same parsing as IntegerCollection.FromString; the Double from Val is narrowed to Long on
        ''' Add.
        ''' </summary>
        Public Sub FromString(ByVal Value As String)
            Me.Clear()
            If Value > String.Empty Then
                Dim Numbers() As String = Value.Split(CChar(","))
                For Each Number As String In Numbers
                    If Number > String.Empty Then
                        Me.Add(Val(Number))
                    End If
                Next
            End If

        End Sub


        Private Class AscComparer
            Implements System.Collections.Generic.IComparer(Of Long)
            Public Function Compare(ByVal x As Long, ByVal y As Long) As Integer Implements System.Collections.Generic.IComparer(Of Long).Compare
                If x > y Then Return 1
                If x < y Then Return -1
                Return 0
            End Function
        End Class

        Private Class DescComparer
            Implements System.Collections.Generic.IComparer(Of Long)
            Public Function Compare(ByVal x As Long, ByVal y As Long) As Integer Implements System.Collections.Generic.IComparer(Of Long).Compare
                If x > y Then Return -1
                If x < y Then Return 1
                Return 0
            End Function
        End Class
    End Class
    Public Class NamedDecimal
        Public Name As String
        Public Value As Decimal
        Sub New(ByVal Name As String, ByVal Value As Decimal)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Class
    Public Class NamedDecimalCollection
        Inherits List(Of NamedDecimal)
        ''' <summary>
        ''' Linear search that returns the first entry whose Name matches; Option Compare Text makes
        ''' the match case-insensitive, so "Total" finds "TOTAL". When no entry matches, the loop
        ''' ends and the property returns Nothing.
        ''' </summary>
        Default Overloads ReadOnly Property Item(ByVal Name As String) As NamedDecimal
            Get
                For Each I As NamedDecimal In Me
                    If I.Name = Name Then Return I
                Next

            End Get
        End Property
        ''' <summary>
        ''' Find-or-create: a missing name is added with value 0, so the Value setter always has an
        ''' entry to write to.
        ''' </summary>
        Private Function GetItem(ByVal Name As String) As NamedDecimal
            Dim Result As NamedDecimal = Me.Item(Name)
            If Result Is Nothing Then
                Result = New NamedDecimal(Name, 0)
                Me.Add(Result)
            End If
            Return Result
        End Function
        Overloads Property Value(ByVal Name As String) As Decimal
            Get
                ' Reading a missing name returns 0 (Nothing for Decimal) without adding it; only
                ' the setter adds entries.
                Dim Result As NamedDecimal = Me.Item(Name)
                If Result IsNot Nothing Then
                    Return Result.Value
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Decimal)
                GetItem(Name).Value = value
            End Set
        End Property
    End Class
    Public Class DecimalCollection
        Inherits List(Of Decimal)

        Public Sub SortAscending()
            Sort(New AscComparer)
        End Sub
        Public Sub SortDescending()
            Sort(New DescComparer)
        End Sub

        Public Overrides Function ToString() As String
            Dim Result As String = String.Empty
            For Each [Decimal] As Decimal In Me
                cc.Add.CommaValue(Result, [Decimal].ToString)
            Next
            Return Result
        End Function

        Public Sub FromString(ByVal Value As String)
            Me.Clear()
            If Value > String.Empty Then
                Dim Numbers() As String = Value.Split(CChar(","))
                For Each Number As String In Numbers
                    If Number > String.Empty Then
                        ' Val reads "." as the decimal point, and its Double result is converted
                        ' to Decimal on Add.
                        Me.Add(Val(Number))
                    End If
                Next
            End If

        End Sub
        Private Class AscComparer
            Implements System.Collections.Generic.IComparer(Of Decimal)
            Public Function Compare(ByVal x As Decimal, ByVal y As Decimal) As Integer Implements System.Collections.Generic.IComparer(Of Decimal).Compare
                If x > y Then Return 1
                If x < y Then Return -1
                Return 0
            End Function
        End Class

        Private Class DescComparer
            Implements System.Collections.Generic.IComparer(Of Decimal)
            Public Function Compare(ByVal x As Decimal, ByVal y As Decimal) As Integer Implements System.Collections.Generic.IComparer(Of Decimal).Compare
                If x > y Then Return -1
                If x < y Then Return 1
                Return 0
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Eventargument with an decimal-number
    ''' </summary>
    Public Class DecimalEventArgs
        Inherits EventArgs
        Public ReadOnly Value As Decimal
        Sub New(ByVal Value As Decimal)
            Me.Value = Value
        End Sub
    End Class
    ''' <summary>
    ''' Eventargument with a cancelable salse plus an decimal
    ''' </summary>
    Public Class DecimalBeforeEventArgs
        Inherits DecimalEventArgs
        ''' <summary>
        ''' Starts False; an event handler may set it to True.
        ''' </summary>
        Public Cancel As Boolean
        Sub New(ByVal Value As Decimal)
            MyBase.New(Value)
        End Sub
    End Class
    ''' <summary>
    ''' Eventargument with an Integer
    ''' </summary>
    Public Class IntegerEventArgs
        Inherits EventArgs
        Public ReadOnly Value As Integer
        Sub New(ByVal Value As Integer)
            Me.Value = Value
        End Sub
    End Class
    ''' <summary>
    ''' Eventargument with a cancelable salse and an Integer
    ''' </summary>
    Public Class IntegerBeforeEventArgs
        Inherits IntegerEventArgs
        Public Cancel As Boolean
        Sub New(ByVal Value As Integer)
            MyBase.New(Value)
        End Sub
    End Class
    ''' <summary>
    ''' Eventargument with a Boolean
    ''' </summary>
    Public Class BooleanEventArgs
        Inherits EventArgs
        Public ReadOnly Value As Boolean
        Sub New(ByVal Value As Boolean)
            Me.Value = Value
        End Sub
    End Class
    ''' <summary>
    ''' Eventargument with a cancelable salse and a Boolean
    ''' </summary>
    Public Class BooleanBeforeEventArgs
        Inherits BooleanEventArgs
        Public Cancel As Boolean
        Sub New(ByVal Value As Boolean)
            MyBase.New(Value)
        End Sub
    End Class
    ''' <summary>
    ''' Defines a Decimal value to support datareaders
    ''' </summary>
    Public Class eDecimalValue

        Private mValue As Decimal
        ''' <summary>
        ''' Starts True, so a new instance reads as empty until it gets a non-zero Value or IsEmpty
        ''' is set to False.
        ''' </summary>
        Private mIsEmpty As Boolean = True

        Public Sub New()

        End Sub
        Public Sub New(ByVal Value As Decimal, ByVal IsEmpty As Boolean)
            Me.Value = Value
            Me.IsEmpty = IsEmpty
        End Sub

        Public Sub Clear()
            Me.mValue = 0
            Me.mIsEmpty = True
        End Sub
        ''' <summary>
        ''' Gets or sets the Value
        ''' </summary>
        Public Property Value() As Decimal
            Get
                Return mValue
            End Get
            Set(ByVal value As Decimal)
                ' Assigns only when the value differs; there is no other effect.
                If Not mValue = value Then
                    mValue = value
                End If
            End Set
        End Property
        Public Property IsEmpty() As Boolean
            Get
                ' A non-zero Value always reports not empty; only at zero does the stored flag
                ' count. A new object gives True, Value = 5 gives False, and Value back to 0 gives
                ' True again, because the flag was never cleared.
                If Not Value = 0 Then Return False
                Return mIsEmpty
            End Get
            Set(ByVal value As Boolean)
                If Not mIsEmpty = value Then
                    mIsEmpty = value
                End If
            End Set
        End Property

        Public Function Clone() As eDecimalValue
            ' Copies through the constructor using the computed IsEmpty, so a non-zero value is
            ' cloned with the flag False.
            Return New eDecimalValue(Value, IsEmpty)
        End Function


        ''' <summary>
        ''' Handels datareaders
        ''' </summary>
        Public Function ToAdo() As Object
            ' Empty values are sent to the database as DBNull.Value, others as the boxed Decimal.
            If IsEmpty Then Return DBNull.Value
            Return Value
        End Function
    End Class

    Public Class Evaluator
        ''' <summary>
        ''' Instance of the last class that compiled successfully; Nothing until the first success.
        ''' </summary>
        Private _Compiled As Object = Nothing
        Private comp As CodeDom.Compiler.CodeDomProvider = New VBCodeProvider
        Private cp As CodeDom.Compiler.CompilerParameters = New CompilerParameters

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes RaiseException True, so code that is rejected or fails to compile throws from
        ''' New.
        ''' </summary>
        Public Sub New(ByVal code As String)
            Compile(code, True)
        End Sub

        ''' <summary>
        ''' Non-throwing form: failure is reported as False.
        ''' </summary>
        Public Function Compile(ByVal Code As String) As Boolean
            Return Compile(Code, False)
        End Function

        Public Function Compile(ByVal Code As String, ByVal RaiseException As Boolean) As Boolean

            ' The text is compiled and run, so only an arithmetic expression is taken: numbers,
            ' names such as Sqrt, operators and parentheses on one line. Without quotes, line
            ' breaks, colons or a dot outside a number nothing but the Math functions can be reached.
            If Not System.Text.RegularExpressions.Regex.IsMatch(Code & "", "^([A-Za-z0-9_ \t+\-*/\\^(),<>=&]|\.(?=[0-9]))*$") Then
                If RaiseException Then Throw New Exception("Error Compiling Expression: not an arithmetic expression")
                Return False
            End If

            ' comp and cp are rebuilt on every call, so each compile gets a fresh provider that
            ' references system, system.data and system.xml and builds an in-memory library.
            comp = Nothing

            If comp Is Nothing Then
                comp = New VBCodeProvider
                cp = New CompilerParameters
                With cp
                    With .ReferencedAssemblies
                        .Add("system.dll")
                        .Add("system.data.dll")
                        .Add("system.xml.dll")
                    End With
                    .GenerateExecutable = False
                    .GenerateInMemory = True
                End With
            End If


            Dim Src As New System.Text.StringBuilder

            ' Wraps Code as the return expression of myScripting.myEvaluator.myFunction As Double;
            ' Imports System.Math lets Sqrt, Pow and similar names resolve without a prefix, so
            ' "2*Sqrt(9)" evaluates to 6.
            With Src
                .Append("Imports System " + vbCrLf)
                .Append("Imports System.Math " + vbCrLf)
                .Append("namespace myScripting" + vbCrLf)
                .Append("  public class myEvaluator" + vbCrLf)
                .AppendFormat("    public function {1}() AS {0}" + vbCrLf, "Double", "myFunction")
                .Append("        " + vbCrLf)
                .Append("        return " & Code)
                .Append("        " + vbCrLf)
                .Append("    end function" + vbCrLf)
                .Append("  end class" + vbCrLf)
                .Append("end namespace" + vbCrLf)
            End With


            Dim Results As CompilerResults = comp.CompileAssemblyFromSource(cp, Src.ToString)

            ' On success _Compiled is replaced. On failure it keeps the previous instance, so
            ' Evaluate still runs the earlier expression.
            If Not Results.Errors.HasErrors Then
                Dim asm As [Assembly] = Results.CompiledAssembly
                _Compiled = asm.CreateInstance("myScripting.myEvaluator")
                Return True
            Else

                If RaiseException Then
                    Dim Errors As New System.Text.StringBuilder
                    Errors.Append("Error Compiling Expression: ")

                    ' All compiler error texts are appended into one exception message.
                    For Each er As CompilerError In Results.Errors
                        Errors.AppendFormat("{0}", er.ErrorText)
                    Next

                    Throw New Exception("Error Compiling Expression: " & Errors.ToString)
                Else
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Compile must have succeeded at least once, because with _Compiled still Nothing, GetType
        ''' runs outside the Try and throws. Exceptions raised while the expression runs are
        ''' returned as the result object rather than thrown, so callers check whether the result is
        ''' an Exception. Double arithmetic gives Infinity for 1/0 instead of an exception.
        ''' </summary>
        Public ReadOnly Property Evaluate() As Object
            Get
                Dim mi As MethodInfo = _Compiled.GetType.GetMethod("myFunction")
                Try
                    Return mi.Invoke(_Compiled, Nothing)
                Catch ex As Exception
                    Return ex
                End Try
            End Get

        End Property

    End Class


End Namespace
