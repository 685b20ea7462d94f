Imports cc.NorlaRix.Data
Imports cc.NorlaRix.License

''' <summary>004: zips the named files and folders (with their sub-folders; each entry keeps its folder chain from
''' the root, IncludePath) into the archive, lists it and unzips it into a folder beside the archive named after it,
''' where the chain is rebuilt. Input: archive.zip file-or-folder...</summary>
Module CompressionExample

    Function Run(Args As String()) As Integer
        If Args.Length < 2 Then
            Console.WriteLine("usage: Examples zip <archive.zip> <file or folder>...")
            Return 1
        End If
        Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim Zip As New ZipFile(IO.Path.GetFullPath(Args(0))) With {.IncludePath = True}
        AddHandler Zip.ItemError, Sub(s, e) Console.WriteLine("Error " & e.Operation & " " & e.FileName & ": " & e.Exeption.Message)
        Dim Missing As Integer
        For Each Name In Args.Skip(1).Select(Function(n) IO.Path.GetFullPath(n))
            If Not If(IO.Directory.Exists(Name), Zip.Add(New Dir(Name), True), Zip.Add(New File(Name))) Then
                Console.WriteLine("not added: " & Name)
                Missing += 1
            End If
        Next
        Console.WriteLine(Zip.LongName & ": " & Zip.Count & " files")
        For Each Name In Zip.FileLongNames
            Console.WriteLine("  " & Name)
        Next
        Dim Target = Zip.Dir(Zip.ShortName)
        Console.WriteLine("Unzipped into " & Target.LongName & ": " & Zip.ExtractAll(Target).Count & " files")
        Return If(Missing > 0, 1, 0)
    End Function

End Module
