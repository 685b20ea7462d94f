' Shared getters for ids, numbers, fonts, minimum and maximum, fractional digits and the
' application's open forms. Many members only forward to library classes; the rest compute here. A
' WindowsFormsApplicationBase is created on first use and kept in mApplicationBase. OpenForms and
' LastOpenForm read through it, and Do.SetCursor uses LastOpenForm to pick the form whose cursor
' changes.
Option Compare Text
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ApplicationServices

Public Class [Get]

   ''' <summary>
   ''' Created lazily by ApplicationBase and then shared by every caller.
   ''' </summary>
   Shared mApplicationBase As WindowsFormsApplicationBase

#Region "Ids"

   Public Shared Function NewId() As String
      ' GetRandomFileName returns an 8.3 name of random characters, so removing the dot gives an
      ' id of 11 characters.
      Return IO.Path.GetRandomFileName.Replace(".", "")
   End Function

   Public Shared Function NewId(Length As Integer, IsUpper As Boolean) As String
      ' Length must be between 0 and 11; a larger value makes Substring throw
      ' ArgumentOutOfRangeException. E.g. (6, True) gives six upper-case characters.
      Dim ReturnValue As String = IO.Path.GetRandomFileName.Replace(".", "").Substring(0, Length)
      If IsUpper Then ReturnValue = ReturnValue.ToUpper
      Return ReturnValue
   End Function

   Public Shared Function NewIdNum() As Long
      ' Takes the first 13 characters of the library number, which must have at least 13, and adds
      ' TickCount divided by the current second plus one. E.g. 120000 ticks at second 59 adds
      ' 2000; the Double sum is converted to Long.
      Return Val(cc.NorlaRix.Numeric.Number.NewIdNum.ToString.Substring(0, 13)) + My.Computer.Clock.TickCount / (Now.Second + 1)
   End Function

#End Region

#Region "Number"

   Public Shared Function [Decimal](Value As String) As Decimal
      Return cc.NorlaRix.Numeric.Number.FromText(Value)
   End Function

   Public Shared Function Rounded(Value As Decimal, Decimals As Integer) As Decimal
      ' Midpoints round away from zero: 2.5 gives 3, -2.5 gives -3, and Rounded(1.005, 2) gives
      ' 1.01, where default banker's rounding would give 2 for 2.5.
      Return Math.Round(Value, Decimals, MidpointRounding.AwayFromZero)
   End Function

   Public Shared ReadOnly Property DecimalSeparator() As Char
      Get
         Return cc.NorlaRix.Text.Number.DecimalSeparator()
      End Get
   End Property

   Public Shared ReadOnly Property GroupSeparator() As Char
      Get
         Return cc.NorlaRix.Text.Number.GroupSeparator()
      End Get
   End Property

   Public Shared Function CleanFileName(FileName As String) As String
      Return cc.NorlaRix.Data.FileId.CleanFileName(FileName)
   End Function

   Public Shared Function TwoLines() As String
      Return vbCrLf & vbCrLf
   End Function

   Public Shared Function DigitsOf(Text As String) As String
      Dim ReturnValue As String = String.Empty
      ' Keeps only the characters 0 to 9 in their order, e.g. "+39 (02) 1234" gives "39021234". An
      ' empty or Nothing text gives "".
      If Text > String.Empty Then
         For Each c As Char In Text.ToCharArray
            Select Case c
               Case "0"c To "9"c : ReturnValue &= c
            End Select
         Next
      End If
      Return ReturnValue
   End Function

   Public Shared Function StringCollection(ParamArray Values As String()) As cc.NorlaRix.Text.StringCollection
      Dim ReturnValue As New cc.NorlaRix.Text.StringCollection
      ReturnValue.FromValues(Values)
      Return ReturnValue
   End Function

   Public Shared Function NewBox() As cc.NorlaRix.Data.DataBox
      Return New cc.NorlaRix.Data.DataBox
   End Function

   Public Shared Function EnterSign() As String
      Return "¬"
   End Function

   Public Shared Function PipeSign() As String
      Return "|"
   End Function

#End Region

#Region "Fonts"

   ''' <summary>
   ''' Each font getter returns a new Font built from the source, so family and size are kept. The
   ''' style is replaced, not combined, which drops italic or underline.
   ''' </summary>
   Public Shared Function Bold(Control As Control) As Font
      Return New Font(Control.Font, FontStyle.Bold)
   End Function

   Public Shared Function Bold(Font As Font) As Font
      Return New Font(Font, FontStyle.Bold)
   End Function

   Public Shared Function Regular(Control As Control) As Font
      Return New Font(Control.Font, FontStyle.Regular)
   End Function

   Public Shared Function Regular(Font As Font) As Font
      Return New Font(Font, FontStyle.Regular)
   End Function

   Public Shared Function Font(Control As Control, IsBold As Boolean) As Font
      If IsBold Then
         Return [Get].Bold(Control)
      Else
         Return [Get].Regular(Control)
      End If
   End Function

   Public Shared Function Font(Value As Font, IsBold As Boolean) As Font
      If IsBold Then
         Return [Get].Bold(Value)
      Else
         Return [Get].Regular(Value)
      End If
   End Function

   Public Shared Function Font(Value As Font, IsBold As Boolean, Size As Single) As Font
      If IsBold Then
         ' This overload keeps only the family from Value and takes the given Size in the default
         ' unit, points.
         Return New Font(Value.FontFamily, Size, FontStyle.Bold)
      Else
         Return New Font(Value.FontFamily, Size, FontStyle.Regular)
      End If
   End Function

#End Region

#Region "Math"

   Public Shared Function Higher(Num1 As Decimal, Num2 As Decimal) As Decimal
      If Num1 > Num2 Then Return Num1 Else Return Num2
   End Function

   Public Shared Function Higher(Num1 As Integer, Num2 As Integer) As Integer
      If Num1 > Num2 Then Return Num1 Else Return Num2
   End Function

   Public Shared Function Lower(Num1 As Decimal, Num2 As Decimal) As Decimal
      If Num1 < Num2 Then Return Num1 Else Return Num2
   End Function

   Public Shared Function Lower(Num1 As Integer, Num2 As Integer) As Integer
      If Num1 < Num2 Then Return Num1 Else Return Num2
   End Function

   Public Shared Function IntegerOf(Value As Decimal) As Integer
      Return cc.NorlaRix.Numeric.Number.GetIntegerOf(Value)
   End Function

   Public Shared Function ValueOrOne(Value As Decimal) As Decimal
      Return cc.NorlaRix.Numeric.Number.GetValueOrOne(Value)
   End Function

   Public Shared Function ValueIfNot(ValueIs As Integer, NotValue As Integer) As String
      Return cc.NorlaRix.Numeric.Number.ValueIfNot(ValueIs, NotValue)
   End Function

   Public Shared Function ValueIfNotNull(Value As Decimal, DefaultValue As Decimal) As Decimal
      ' Zero counts as the missing case: (0, 5) gives 5, (3, 5) gives 3.
      If Value <> 0 Then
         Return Value
      Else
         Return DefaultValue
      End If
   End Function

   Public Shared Function DecimalsValueOf(Number As Decimal) As Decimal
      ' Returns the fractional part of the absolute value, e.g. -3.75 gives 0.75.
      If Number < 0 Then Number = Math.Abs(Number)
      Return Number - Math.Floor(Number)
   End Function

   Public Shared Function DecimalsDigitOf(Number As Decimal, DigitPos As Integer) As Integer
      ' DigitPos counts from 1 after the separator, because the fraction prints as "0.xyz". E.g.
      ' 12.345 with DigitPos 2 reads "4". Positions past the last digit give 0, since Val("") is
      ' 0.
      Return Val(Mid(DecimalsValueOf(Number).ToString, DigitPos + 2, 1))
   End Function

#End Region

#Region "Application"

   Public Shared ReadOnly Property ApplicationBase() As WindowsFormsApplicationBase
      Get
         ' Created on first access and reused afterward.
         If mApplicationBase Is Nothing Then mApplicationBase = New WindowsFormsApplicationBase
         Return mApplicationBase
      End Get
   End Property

   Public Shared ReadOnly Property OpenForms() As FormCollection
      Get
         Return ApplicationBase.OpenForms
      End Get
   End Property

   Public Shared ReadOnly Property LastOpenForm() As Form
      Get
         Dim Forms As FormCollection = [Get].OpenForms
         If Forms IsNot Nothing AndAlso Forms.Count <> 0 Then
            ' Returns the last entry of the collection, or Nothing when no form is open.
            Return Forms.Item(Forms.Count - 1)
         Else
            Return Nothing
         End If
      End Get
   End Property

#End Region

End Class
