Imports cc.Country.Italy

''' <summary>013: Italian codes, good and bad input.</summary>
Public Class Core013ItalyTests

    <Fact>
    Sub CodiceFiscale()
        Dim C As New CodiceFiscale(" rss mra 85t10 a562s ")
        Assert.Equal("RSSMRA85T10A562S", C.ToString)
        Assert.True(C.Validate)
        Assert.Equal("RSS MRA 85T10 A562 S", C.ToFormat)
        Assert.Equal(New Date(1985, 12, 10), C.BirthDate)
        Assert.False(C.IsFemale)
        Dim Woman As New CodiceFiscale("BNCLRA90A41H501F")
        Assert.True(Woman.Validate)
        Assert.True(Woman.IsFemale)
        Assert.Equal(New Date(1990, 1, 1), Woman.BirthDate)
        Assert.False(New CodiceFiscale("RSSMRA85T10A562X").Validate)
        Assert.False(New CodiceFiscale("RSSMRA85T10A562").Validate)
        Assert.True(cc.Country.Italy.CodiceFiscale.Validate("", True))
        Assert.False(cc.Country.Italy.CodiceFiscale.Validate("", False))
        Assert.True(cc.Country.Italy.CodiceFiscale.Validate("01234567897", False))
    End Sub

    <Fact>
    Sub PartitaIva()
        Dim P As New PartitaIva("it 0123456789 7")
        Assert.True(P.Validate)
        Assert.Equal("IT", P.CountyCode)
        Assert.Equal("01234567897", P.NumberPart)
        Assert.Equal("IT 01 234 567 897", P.ToFormat)
        Assert.True(P.IsPartitaIVA)
        Assert.True(New PartitaIva("12345678903").Validate)
        Assert.True(New PartitaIva("87654321097").Validate)
        Assert.False(New PartitaIva("87654321097").IsPartitaIVA)
        Assert.False(New PartitaIva("01234567890").Validate)
        Assert.False(New PartitaIva("0123456789A").Validate)
        Assert.False(New PartitaIva("DE01234567897").Validate)
        Assert.False(New PartitaIva("123").Validate)
    End Sub

    <Fact>
    Sub IbanAndBic()
        Dim I As New IBAN("IT60 X054 2811 1010 0000 0123 456")
        Assert.True(I.Validate)
        Assert.True(I.IsItalian)
        Assert.Equal(("X", "05428", "11101", "000000123456"), (I.CIN, I.ABI, I.CAB, I.CC))
        Assert.Equal("IT60 X054 2811 1010 0000 0123 456", I.ToFormat)
        Assert.False(New IBAN("IT61X0542811101000000123456").Validate)
        Assert.False(New IBAN("IT60Y0542811101000000123456").Validate)
        Assert.False(New IBAN("IT60X0542811101000000123457").Validate)
        Dim Bban As New IBAN With {.BBAN = "X0542811101000000123456"}
        Assert.Equal(("X", "05428", "11101", "000000123456"), (Bban.CIN, Bban.ABI, Bban.CAB, Bban.CC))
        Assert.Equal("X0542811101000000123456", Bban.BBAN)
        Dim Any As New cc.Country.IBAN("DE89 3704 0044 0532 0130 00")
        Assert.True(Any.Validate)
        Assert.False(New cc.Country.IBAN("DE88370400440532013000").Validate)

        Assert.True(New BIC("UNCRITMM").Validate)
        Assert.True(New BIC("UNCRITMMXXX").Validate)
        Assert.False(New BIC("UNCRIT").Validate)
    End Sub
End Class
