Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Security

''' <summary>013: the settings store (DataBox, Bag) and encryption (Crypt, Credentials).</summary>
Public Class Core013StoreTests

    <Fact>
    Sub DataBoxValuesAreSavedAndReadBack()
        Dim D = NewDir("box")
        Dim F = D.File("settings.xml")
        Using Box As New DataBox("Settings", F)
            Box.TextValue("Name") = "Rossi"
            Box.IntegerValue("Count") = 42
            Box.BooleanValue("On") = True
            Box.DateValue("When") = New Date(2024, 5, 6, 7, 8, 9)
            Box.Box("Window").IntegerValue("Width") = 640
            Box.CryptedValue("Secret", "key") = "s3cret"
            Assert.True(Box.SaveToFile)
        End Using
        Assert.Contains("Rossi", F.ContentAscii)
        Assert.DoesNotContain("s3cret", F.ContentAscii)
        Using Box As New DataBox("Settings", F)
            Assert.Equal("Rossi", Box.TextValue("Name"))
            Assert.Equal(42, Box.IntegerValue("Count"))
            Assert.True(Box.BooleanValue("On"))
            Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), Box.DateValue("When"))
            Assert.Equal(640, Box.Box("Window").IntegerValue("Width"))
            Assert.Equal("s3cret", Box.CryptedValue("Secret", "key"))
            Box.TextValue("Name") = ""
            Box.SaveToFile()
        End Using
        Using Box As New DataBox("Settings", F)
            Assert.False(Box.Contains("Name"))
            Assert.Equal("dflt", Box.Value("Name", "dflt"))
        End Using
    End Sub

    <Fact>
    Sub EncryptedDataBoxFile()
        Dim D = NewDir("crypted")
        Dim F = D.File("secret.dat")
        Using Box As New DataBox("Vault", F.LongName, New Crypt("box key"))
            Box.TextValue("Account") = "mario@example.it"
            Assert.True(Box.SaveToFile)
        End Using
        Assert.DoesNotContain("mario", F.ContentAscii)
        Using Box As New DataBox("Vault", F.LongName, New Crypt("box key"))
            Assert.Equal("mario@example.it", Box.TextValue("Account"))
        End Using
        Using Box As New DataBox("Vault", F.LongName, New Crypt("wrong key"))
            Assert.Equal("", Box.TextValue("Account"))
        End Using
    End Sub

    <Fact>
    Sub BagValuesInAStringAndInABox()
        Licensed()
        Dim B As New Bag
        B.TextValue("Town") = "Bozen"
        B.IntegerValue("Zip") = 39100
        B.BooleanValue("Ok") = True
        B.DecimalValue("Rate") = 1.25D
        B.DateValue("Day") = New Date(2023, 12, 31)
        B.CryptedValue("Pin") = "1234"
        Dim Copy As New Bag(B.ToString)
        Assert.Equal("Bozen", Copy.TextValue("Town"))
        Assert.Equal(39100, Copy.IntegerValue("Zip"))
        Assert.True(Copy.BooleanValue("Ok"))
        Assert.Equal(1.25D, Copy.DecimalValue("Rate"))
        Assert.Equal(New Date(2023, 12, 31), Copy.DateValue("Day"))
        Assert.Equal("1234", Copy.CryptedValue("Pin"))
        Assert.DoesNotContain("1234", Copy.ToString)
        Copy.TextValue("Town") = "Meran"
        Assert.Equal("Meran", Copy.TextValue("Town"))
        Assert.Equal("Bozen", B.TextValue("Town"))

        Using Box As New DataBox("Settings")
            Box.BagValue("Address") = B
            Dim Back = Box.BagValue("Address")
            Assert.Equal("Bozen", Back.TextValue("Town"))
        End Using
    End Sub

    <Fact>
    Sub CryptRoundTripsOfStringsStreamsAndFiles()
        Dim D = NewDir("crypt")
        Dim C As New Crypt("a key")
        Dim Secret = C.EncryptString("Grüße, città")
        Assert.NotEqual("Grüße, città", Secret)
        Assert.Equal("Grüße, città", C.DecryptString(Secret))
        Assert.Equal("Grüße, città", New Crypt("a key").DecryptFromBytesText(C.EncryptToBytesText("Grüße, città")))
        Assert.NotEqual(Secret, New Crypt("b key").EncryptString("Grüße, città"))

        Dim Plain = D.File("plain.txt")
        Plain.Content = String.Join(vbCrLf, Enumerable.Repeat("line of text", 500))
        Assert.True(C.Encrypt(Plain, D.File("plain.enc")))
        Assert.NotEqual(Plain.Content, D.File("plain.enc").Content)
        Assert.True(C.Decrypt(D.File("plain.enc"), D.File("back.txt")))
        Assert.Equal(Plain.Content, D.File("back.txt").Content)

        Using S As New MemoryStream(System.Text.Encoding.Unicode.GetBytes("stream text"))
            Assert.True(C.Encrypt(D.File("stream.enc").LongName, S))
        End Using
        Assert.Equal("stream text", C.Decrypt(D.File("stream.enc").LongName, Nothing))
    End Sub

    <Fact>
    Sub CredentialsKeepTheirPasswordsCrypted()
        Licensed()
        Dim List As New Credentials
        List.Add(New Credential("mail", "pw1"))
        List.Add(New Credential("ftp", "pw2"))
        Dim Box = List.ToBox
        Assert.DoesNotContain("pw1", Box.ToXml)
        Dim Back As New Credentials(DataBox.GetBox(Box.ToXml))
        Assert.Equal({"mail", "ftp"}, Back.Select(Function(c) c.Name))
        Assert.Equal({"pw1", "pw2"}, Back.Select(Function(c) c.Password))
        Assert.Equal(List(0).Id, Back(0).Id)
    End Sub
End Class
