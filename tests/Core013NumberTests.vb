Imports System.Globalization
Imports cc.NorlaRix.Numeric

''' <summary>013: number formatting and parsing, flag sets and bits.</summary>
Public Class Core013NumberTests

    Enum Options
        Bold
        Italic
        Underline
    End Enum

    <Fact>
    Sub NumbersAreFormattedAndParsedInTheUsersCulture()
        Dim Before = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            Assert.Equal(1234.56D, Number.FromText("1234,56"))
            Assert.Equal("1234.56", Number.ToText(1234.56D))
            Assert.Equal(3.75D, cc.[To].Decimal("3,75"))
            Assert.Equal(1234567.5D, cc.[To].Decimal("1.234.567,5".Replace(".", "")))
            Assert.Equal("1.234,50", cc.[To].Text(1234.5D, 2))
            Assert.Equal("", cc.[To].Text(0D, 2))
            Assert.Equal("2.000,20", cc.NorlaRix.Formats.Numbers.NumericFormat(2000.2D))
            Assert.Equal("0,50", cc.NorlaRix.Formats.Numbers.NumericFormat(0.5D))
            Assert.Equal("2000", cc.NorlaRix.Formats.Numbers.NumericFormat(2000D, 0, True, False))
            Assert.Equal(",", Number.DecimalSeparator)
            Assert.Equal(2, Number.GetNumOfDecsOf(1.25D))
            Assert.Equal({3, 42}, {Number.GetIntegerOf(3.75D), Number.GetIntegerOf(42D)})
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            Assert.Equal(1234.56D, Number.FromText("1234.56"))
            Assert.Equal("1,234.50", cc.[To].Text(1234.5D, 2))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Before
        End Try
        Assert.Equal(2.35D, cc.[Get].Rounded(2.345D, 2))
        Assert.Equal(-2.35, Number.Round(-2.345, 2))
        Assert.Equal("Bk", cc.[To].Number64(100))
        Assert.Equal(-100, cc.From.Number64("-Bk"))
    End Sub

    <Fact>
    Sub Flag32AndBits()
        Dim F As New Flag32
        F(0) = True
        F(3) = True
        F(31) = True
        Assert.Equal(1 Or 8 Or Integer.MinValue, F.Value)
        Assert.True(F(31))
        Assert.False(F(1))
        Assert.Equal("1001" & New String("0"c, 27) & "1", F.ToString)
        Assert.Equal("1219991", F.ShortField)
        Dim Back As New Flag32
        Back.ShortField = F.ShortField
        Assert.Equal(F.Value, Back.Value)
        Assert.Throws(Of Exception)(Sub() F(32) = True)

        Dim Style As New Generic.Flag32(Of Options)
        Dim Changes = 0
        AddHandler Style.Changed, Sub() Changes += 1
        Style(Options.Bold) = True
        Style(Options.Underline) = True
        Assert.Equal("Bold, Underline", Style.ToText)
        Assert.Equal("101", Style.ToString)
        Assert.Equal(2, Changes)

        Dim B As New Bits(5)
        Assert.True(B(2))
        B(1) = True
        Assert.Equal(7, B.Value)
        Assert.Equal("111" & New String("0"c, 29), B.ToString)
        Assert.True(Bits.IsBit(-1, 31))
        Assert.Equal(Integer.MinValue, Bits.SetBitOn(0, 31))
        Assert.Equal(5, Bits.SetBitOff(7, 1))
    End Sub

    <Fact>
    Sub Flag64KeepsSixtyFourFlags()
        Dim F As New Flag64
        F(0) = True
        F(40) = True
        F(63) = True
        Assert.True(F(40))
        Assert.False(F(39))
        Assert.Equal(64, F.ToString.Length)
        Dim Back As New Flag64
        Back.ShortField = F.ShortField
        Assert.Equal(F.ToString, Back.ToString)
        F(63) = False
        Dim Same As New Flag64(F.Value)
        Assert.Equal(F.ToString, Same.ToString)
        Back.FromString("0101")
        Assert.Equal("0101", Back.ShortDigits)
        Back.Clear()
        Assert.Equal("", Back.ShortField)
    End Sub

    <Fact>
    Sub Flag64ValueIsTheBitPatternOfItsFlags()
        Dim One As New Flag64(1)
        Assert.True(One(0))
        Assert.False(One(32))
        Assert.Equal(1L, One.Value)
        Assert.Equal(3000000000L, New Flag64(3000000000L).Value)
    End Sub
End Class
