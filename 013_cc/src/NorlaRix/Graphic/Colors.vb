' Colors is a list of System.Drawing colors with shared helpers. They convert to and from a packed
' RGB integer, average channels, draw swatch bitmaps and fill the list from the KnownColor
' enumeration, split into system and non-system colors. The list sorts either by hue, saturation
' and brightness, or by a six-number key that RGBComparer derives from each color's channels.
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Runtime.InteropServices.Marshal

Namespace NorlaRix.Graphic
Public Class Colors
  Inherits List(Of Color)

  ''' <summary>
  ''' Value holds red in the low byte, green in the next and blue in the third; the top byte is
  ''' ignored. Example: &amp;HFF8000 gives R 0, G 128, B 255. Negative values skip the
  ''' branch and return the default Color.
  ''' </summary>
  Public Shared Function FromVb6(ByVal Value As Integer) As Color
    Dim r As Integer
    Dim g As Integer
    Dim b As Integer

    If Value >= 0 Then
      r = &HFF& And Value
      g = (&HFF00& And Value) \ &H100&
      b = (&HFF0000 And Value) \ &H10000

      Return Color.FromArgb(r, g, b)
    End If
  End Function
  ''' <summary>
  ''' The inverse of FromVb6, dropping alpha: R 0, G 128, B 255 gives 0 + 32768 + 16711680 =
  ''' 16744448, which is &amp;HFF8000.
  ''' </summary>
  Public Shared Function ToVb6(ByVal Value As Color) As Integer
    Return Value.R + Value.G * 256 + Value.B * 65536
  End Function
  ''' <summary>
  ''' Averages each channel, alpha included. CInt rounds halves to even, so 255 and 0 give 128, 1
  ''' and 2 give 2, and 2 and 3 also give 2.
  ''' </summary>
  Public Shared Function GetMixedColor(ByVal Color1 As Color, ByVal Color2 As Color) As Color
    Dim A As Integer = CInt((CInt(Color1.A) + Color2.A) / 2)
    Dim R As Integer = CInt((CInt(Color1.R) + Color2.R) / 2)
    Dim G As Integer = CInt((CInt(Color1.G) + Color2.G) / 2)
    Dim B As Integer = CInt((CInt(Color1.B) + Color2.B) / 2)
    Return Color.FromArgb(A, R, G, B)
  End Function
  Public Sub AddKnownColors()
    AddColorsTo(Me)
  End Sub
  Public Sub AddSystemColors()
    AddSystemColorsTo(Me)
  End Sub

  Public Shared Function GetColors() As Colors
    Dim Items As New Colors
    AddColorsTo(Items)
    Return Items
  End Function
  Public Shared Function GetSystemColors() As Colors
    Dim Items As New Colors
    AddSystemColorsTo(Items)
    Return Items
  End Function
  ''' <summary>
  ''' Appends every non-system KnownColor, and AddSystemColorsTo appends the rest, so the two
  ''' together cover the enumeration. Nothing checks for duplicates, so calling AddKnownColors twice
  ''' lists each color twice.
  ''' </summary>
  Private Shared Sub AddColorsTo(ByVal Colors As Colors)
    For Each Known As KnownColor In Cln.Enum.Items(Of KnownColor)()
      Dim Color As Color = Drawing.Color.FromKnownColor(Known)
      If Not Color.IsSystemColor Then
        Colors.Add(Color)
      End If
    Next
  End Sub
  Private Shared Sub AddSystemColorsTo(ByVal Colors As Colors)
    For Each Known As KnownColor In Cln.Enum.Items(Of KnownColor)()
      Dim Color As Color = Drawing.Color.FromKnownColor(Known)
      If Color.IsSystemColor Then
        Colors.Add(Color)
      End If
    Next
  End Sub

  Public Sub SortByRGB()
    Sort(New RGBComparer)
  End Sub
  Public Sub SortByColor()
		Sort(New ColorComparer)
  End Sub

  Public Class ColorComparer
    Inherits System.Collections.Generic.Comparer(Of Color)
    Public Overrides Function Compare(ByVal x As System.Drawing.Color, ByVal y As System.Drawing.Color) As Integer
      Return Colors.Compare(x, y)
    End Function
  End Class
  ''' <summary>
  ''' Sorts ascending by hue, then saturation, then brightness. Gray and pure red both have hue 0,
  ''' but gray's saturation of 0 is below red's 1, so gray comes first.
  ''' </summary>
  Public Shared Function Compare(ByVal x As Color, ByVal y As Color) As Integer
    Dim Ret As Integer

    Dim SattX, SattY As Single
    Dim HueX, HueY As Single
    Dim lichtX, lichtY As Single
    SattX = x.GetSaturation
    SattY = y.GetSaturation
    HueX = x.GetHue
    HueY = y.GetHue
    lichtX = x.GetBrightness
    lichtY = y.GetBrightness

    If HueX < HueY Then
      '(1)Soll vor (2)
      Ret = -1
    ElseIf HueX > HueY Then
      '(1)Soll nach (2)
      Ret = 1
    Else

      If SattX < SattY Then
        '(1)Soll vor (2)
        Ret = -1
      ElseIf SattX > SattY Then
        '(1)Soll nach (2)
        Ret = 1
      Else

        If lichtX < lichtY Then
          '(1)Soll vor (2)
          Ret = -1
        ElseIf lichtX > lichtY Then
          '(1)Soll nach (2)
          Ret = 1
        Else

          Ret = 0
        End If
      End If
    End If

    Return Ret
  End Function

  Private Class RGBComparer
    Inherits System.Collections.Generic.Comparer(Of Color)
    ''' <summary>
    ''' Compares the six keys in order, and when all are equal it falls through to the default 0.
    ''' </summary>
    Public Overrides Function Compare(ByVal x As System.Drawing.Color, ByVal y As System.Drawing.Color) As Integer
      Dim Xa, Xb, Xc, Xd, Xe, Xf As Integer
      Dim Ya, Yb, Yc, Yd, Ye, Yf As Integer

      GetABC(x, Xa, Xb, Xc, Xd, Xe, Xf)
      GetABC(y, Ya, Yb, Yc, Yd, Ye, Yf)

      If Xa > Ya Then
        Return 1
      ElseIf Xa < Ya Then
        Return -1
      ElseIf Xb > Yb Then
        Return 1
      ElseIf Xb < Yb Then
        Return -1
      ElseIf Xc > Yc Then
        Return 1
      ElseIf Xc < Yc Then
        Return -1
      ElseIf Xd > Yd Then
        Return 1
      ElseIf Xd < Yd Then
        Return -1
      ElseIf Xe > Ye Then
        Return 1
      ElseIf Xe < Ye Then
        Return -1
      ElseIf Xf > Yf Then
        Return 1
      ElseIf Xf < Yf Then
        Return -1
      End If
    End Function
    ''' <summary>
    ''' Builds six values around the color wheel: R, the R-G average, G, the G-B average, B and the
    ''' B-R average, with factors 6 down to 1, then sorts them by value and then factor. A is the
    ''' lowest value times its factor. B to F are the highest value and then the second to fifth
    ''' lowest, each times that same factor, because after sorting the lowest sits at index 0. Pure
    ''' red gives values 255, 128, 0, 0, 0, 128, and the lowest is B with factor 2, so the key is 0,
    ''' 510, 0, 0, 256, 256.
    ''' </summary>
    Private Sub GetABC(ByVal Color As Color, _
      ByRef A As Integer, ByRef B As Integer, ByRef C As Integer, _
      ByRef D As Integer, ByRef E As Integer, ByRef F As Integer)
      Dim Vals As New AbcValues
      Vals.AddValue(Color.R, 6)
      ' R is widened to Short before adding, so the sum, up to 510, is not computed as Byte. The
      ' Double average is rounded to Integer when passed, so 127.5 becomes 128.
      Vals.AddValue((Int(CShort(Color.R)) + Color.G) / 2, 5)
      Vals.AddValue(Color.G, 4)
      Vals.AddValue((Int(CShort(Color.G)) + Color.B) / 2, 3)
      Vals.AddValue(Color.B, 2)
      Vals.AddValue((Int(CShort(Color.B)) + Color.R) / 2, 1)

      Dim Val As AbcValue = Vals.GetLowest

      A = Val.A
      B = Val.B
      C = Val.C
      D = Val.D
      E = Val.E
      F = Val.F
    End Sub
    Private Class AbcValue
      Public ReadOnly Parent As AbcValues
      Public ReadOnly RGBVal As Integer
      Public ReadOnly Faktor As Integer

      Public Sub New(ByVal Parent As AbcValues, ByVal RGBVal As Integer, ByVal Faktor As Integer)
        Me.Parent = Parent
        Me.RGBVal = RGBVal
        Me.Faktor = Faktor
      End Sub
      Public ReadOnly Property A As Integer
        Get
          Return RGBVal * Faktor
        End Get
      End Property
      Public ReadOnly Property Index As Integer
        Get
          Return Parent.IndexOf(Me)
        End Get
      End Property
      Public ReadOnly Property B As Integer
        Get
          If Me.Index > 0 Then
            Return Parent.Item(Index - 1).RGBVal * Faktor
          Else
            Return Parent.Item(5).RGBVal * Faktor
          End If
        End Get
      End Property
      Public ReadOnly Property C As Integer
        Get
          If Me.Index < 5 Then
            Return Parent.Item(Index + 1).RGBVal * Faktor
          Else
            Return Parent.Item(0).RGBVal * Faktor
          End If
        End Get
      End Property
      Public ReadOnly Property D As Integer
        Get
          If Me.Index < 4 Then
            Return Parent.Item(Index + 2).RGBVal * Faktor
          Else
            Return Parent.Item(1).RGBVal * Faktor
          End If
        End Get
      End Property
      Public ReadOnly Property E As Integer
        Get
          If Me.Index < 3 Then
            Return Parent.Item(Index + 3).RGBVal * Faktor
          Else
            Return Parent.Item(2).RGBVal * Faktor
          End If
        End Get
      End Property
      Public ReadOnly Property F As Integer
        Get
          If Me.Index < 2 Then
            Return Parent.Item(Index + 4).RGBVal * Faktor
          Else
            Return Parent.Item(3).RGBVal * Faktor
          End If
        End Get
      End Property
    End Class
    Private Class AbcValues
      Inherits System.Collections.Generic.List(Of AbcValue)
      Public Function AddValue(ByVal RGBVal As Integer, ByVal Faktor As Integer) As AbcValue
        Dim Val As New AbcValue(Me, RGBVal, Faktor)
        Add(Val)
        Return Val
      End Function
      Public Function GetLowest() As AbcValue
        SortVals()
        Return Me.Item(0)
      End Function
      Public Sub SortVals()
        Sort(New Comparer)
      End Sub
      Private Class Comparer
        Inherits Collections.Generic.Comparer(Of AbcValue)
        ''' <summary>
        ''' Sorts ascending by value, then by factor, and equal pairs fall through to 0.
        ''' </summary>
        Public Overrides Function Compare(ByVal x As AbcValue, ByVal y As AbcValue) As Integer
          If x.RGBVal > y.RGBVal Then
            Return 1
          ElseIf x.RGBVal < y.RGBVal Then
            Return -1
          ElseIf x.Faktor > y.Faktor Then
            Return 1
          ElseIf x.Faktor < y.Faktor Then
            Return -1
          End If
        End Function
      End Class
    End Class
  End Class

  ''' <summary>
  ''' Compares only the four ARGB channels, whereas Color.Equals also compares name and known-color
  ''' state, so Color.Red matches Color.FromArgb(255, 255, 0, 0) here.
  ''' </summary>
  Public Shared Function IsSameColor(ByVal c1 As Color, ByVal c2 As Color) As Boolean
    Return (c1.A = c2.A) AndAlso (c1.R = c2.R) AndAlso (c1.G = c2.G) AndAlso (c1.B = c2.B)
  End Function

  Public Shared Function GetImage(ByVal Color As Color, ByVal Width As Integer, ByVal Height As Integer) As Bitmap
    Return GetImage(Color, New Size(Width, Height))
  End Function
  ''' <summary>
  ''' The caller owns the returned bitmap. For 16 by 16 the fill covers (1, 1, 14, 14) and the dark
  ''' gray border covers (0, 0, 15, 15). DrawRectangle draws that border one pixel wider and taller,
  ''' so it reaches the last row and column.
  ''' </summary>
  Public Shared Function GetImage(ByVal Color As Color, ByVal Size As Size) As Bitmap
    Dim bit As New Bitmap(Size.Width, Size.Height)
    Dim g As Graphics = Graphics.FromImage(bit)
    Dim s As New SolidBrush(Color)
    Dim p As New Pen(Drawing.Color.DarkGray)
    g.FillRectangle(s, New Rectangle(1, 1, Size.Width - 2, Size.Height - 2))

    g.DrawRectangle(p, New Rectangle(0, 0, Size.Width - 1, Size.Height - 1))
    p.Dispose()
    s.Dispose()
    g.Dispose()
    Return bit
  End Function
End Class
End Namespace
