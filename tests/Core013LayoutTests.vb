Imports cc.NorlaRix.Data

''' <summary>013: per-user layout values through My.LayoutMaster (the registry; Mono's emulation here).</summary>
Public Class Core013LayoutTests

    <Fact>
    Sub LayoutValuesAreKeptForTheUser()
        Licensed()
        Dim L = cc.My.LayoutMaster
        Assert.Equal("Software\NorlaRix\" & cc.NorlaRix.Application.Name, L.RegistryPath)
        Dim Id = "Core013"
        Dim D = NewDir("layout")
        L.TextValue(Id & "Text") = "Hello"
        L.IntegerValue(Id & "Int") = 17
        L.DecimalValue(Id & "Dec") = 2.5
        L.BooleanValue(Id & "Bool") = True
        L.DateValue(Id & "Date") = New Date(2024, 2, 29, 10, 30, 0)
        L.DirValue(Id & "Dir") = D
        L.Layout(Id & "Grid").IntegerValue("Width") = 320

        Dim Again As New cc.NorlaRix.Control.LayoutMaster(L.RegistryPath)
        Assert.Equal("Hello", Again.TextValue(Id & "Text"))
        Assert.Equal(17, Again.IntegerValue(Id & "Int"))
        Assert.Equal(2.5, Again.DecimalValue(Id & "Dec"))
        Assert.True(Again.BooleanValue(Id & "Bool"))
        Assert.Equal(New Date(2024, 2, 29, 10, 30, 0), Again.DateValue(Id & "Date"))
        Assert.True(D = Again.DirValue(Id & "Dir"))
        Assert.True(D = Again.DefaultDirValue(Id & "Dir"))
        Assert.Equal(320, Again.Layout(Id & "Grid").IntegerValue("Width"))
        Assert.Equal("-1", Microsoft.Win32.Registry.CurrentUser.OpenSubKey(L.RegistryPath).GetValue(Id & "Bool"))

        L.IntegerValue(Id & "Int") = 0
        Assert.Equal("none", Again.TextValue(Id & "Int", "none"))
        D.Delete()
        Assert.True(Again.DefaultDirValue(Id & "Dir") = Dir.SpecialDirs.DesktopDirectory)
    End Sub
End Class
