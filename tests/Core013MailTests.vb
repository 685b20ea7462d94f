Imports cc.NorlaRix.Net

''' <summary>013: mail templates and e-mail addresses.</summary>
Public Class Core013MailTests

    <Fact>
    Sub MailTextPlaceholdersAreReplaced()
        Licensed()
        Dim T As New MailText(cc.World.LanguageIds.Italian) With {
            .Subject = "Fattura [Numero] del [Mese] [Anno]",
            .Body = "Gentile [nome], in allegato la fattura [Number]. [Firma]",
            .BodyHtml = "<p>[Name]</p>"}
        T.ReplaceDefaultVariables("Rossi", New Date(2024, 3, 5), "17")
        T.ReplaceVariable("Firma", "Saluti")
        Assert.Equal("Fattura 17 del marzo 2024", T.Subject)
        Assert.Equal("Gentile Rossi, in allegato la fattura 17. Saluti", T.Body)
        Assert.Equal("<p>Rossi</p>", T.BodyHtml)

        Dim G As New MailText(cc.World.LanguageIds.German) With {.Subject = "Größe im [Monat]"}
        G.ReplaceDateVariable(New Date(2024, 3, 5))
        G.ReplaceUmlaute()
        Assert.Equal("Groesse im Maerz", G.Subject)

        Dim Copy = T.Clone
        Assert.Equal((T.Language, T.Subject, T.Body, T.BodyHtml), (Copy.Language, Copy.Subject, Copy.Body, Copy.BodyHtml))
        Dim FromBag As New MailText
        FromBag.FromBag(T.ToBag)
        Assert.Equal(T.Body, FromBag.Body)
    End Sub

    <Fact>
    Sub EmailAddressesAndTheirTree()
        Licensed()
        Assert.True(EmailAddress.IsEmailAddress(" mario.rossi@example.it "))
        Assert.False(EmailAddress.IsEmailAddress("mario rossi@example.it"))
        Assert.False(EmailAddress.IsEmailAddress("mario@example"))
        Assert.False(EmailAddress.IsEmailAddress("@example.it"))
        Dim A As New EmailAddress("mario@example.it", """Mario"" Rossi")
        Assert.Equal("Mario Rossi <mario@example.it>", A.DisplayText)
        Assert.True(A.Validate)
        A.Values.TextValue("Phone") = "0471"
        Dim B As New EmailAddress(A.ToBag.TextValue("Address"), A.ToBag.TextValue("DisplayName"))
        B.FromBag(A.ToBag)
        Assert.Equal("0471", B.Values.TextValue("Phone"))

        Dim List As New EmailAddresses From {A, New EmailAddress("anna@example.it")}
        Dim Root = List.TreeItem
        Assert.Equal({"Mario Rossi <mario@example.it>", "anna@example.it"}, Root.SubItems.Cast(Of cc.NorlaRix.Build.ITreeItem).Select(Function(i) i.Text))
        Assert.Same(Root, A.TreeItem.ParentItem)
    End Sub
End Class
