Imports cc.NorlaRix.Data

''' <summary>013: text, CSV, fixed-width and record files.</summary>
#Disable Warning BC40000 ' TextFile is marked obsolete for CSV only
Public Class Core013TextFileTests

    <Fact>
    Sub CsvFileRowsAreWrittenAndReadBack()
        Dim D = NewDir("csv")
        Dim Csv As New CsvFile(D.File("list.csv"))
        Dim Head = Csv.AddNewRow
        Head.Add("Name") : Head.Add("Town") : Head.Add("Zip")
        Dim Row = Csv.AddNewRow
        Row.Add("Rossi") : Row.Add("Bozen; Süd") : Row.Add("00123")
        Dim Values = Csv.AddNewRow
        Values.TextValue(0) = "Bianchi"
        Values.IntegerValue(2) = 39100
        Values.DecimalValue(3) = 2.5D
        Values.BooleanValue(4) = True
        Assert.True(Csv.Save)
        Assert.Equal({"Name;Town;Zip", "Rossi;""Bozen; Süd"";'00123", "Bianchi;;39100;2.5;-1"}, System.IO.File.ReadAllLines(Csv.FileInfo.FullName))

        Dim Back As New CsvFile(D.File("list.csv"))
        Dim Rows = Back.Rows.Where(Function(r) Not r.IsEmpty).ToList
        Assert.Equal(3, Rows.Count)
        Assert.Equal("Bozen; Süd", Rows(1).TextValue(1))
        Assert.Equal(39100, Rows(2).IntegerValue(2))
        Assert.Equal(2.5D, Rows(2).DecimalValue(3))
        Assert.True(Rows(2).BooleanValue(4))
        Assert.Equal("none", Rows(2).TextValue(1, "none"))
    End Sub

    <Fact>
    Sub OemCsvFileIsConvertedBothWays()
        Dim D = NewDir("oem")
        Dim Csv As New CsvFile(D.File("oem.csv")) With {.IsOEM = True}
        Csv.Encoding = System.Text.Encoding.GetEncoding(1252)
        Csv.AddRow("Müller;Größe")
        Assert.True(Csv.Save)
        Dim Bytes = System.IO.File.ReadAllBytes(Csv.FileInfo.FullName)
        Assert.Equal(System.Text.Encoding.GetEncoding(850).GetBytes("Müller;Größe" & Environment.NewLine), Bytes)
        Dim Back As New CsvFile(D.File("oem.csv")) With {.IsOEM = True}
        Back.Encoding = System.Text.Encoding.GetEncoding(1252)
        Assert.Equal("Größe", Back.Rows(0).TextValue(1))
    End Sub

    <Fact>
    Sub SequentialAndFixedWidthTextFiles()
        Dim D = NewDir("text")
        Dim T As New TextFile(D.File("lines.txt").LongName, TextFile.TextFileFormat.Sequential)
        T.AddRow("first line")
        T.AddRow("second line")
        Assert.True(T.Save)
        Dim Lines As New TextFile(D.File("lines.txt").LongName, TextFile.TextFileFormat.Sequential)
        Assert.Equal({"first line", "second line"}, Lines.Rows.Select(Function(r) r.Data))

        Dim F As New TextFile(D.File("fixed.txt").LongName, TextFile.TextFileFormat.FixedLenght)
        F.FieldLenghts.AddRange({6, 10, 5})
        Dim Row = F.AddRow("")
        Row(0) = "A1"
        Row(1) = "Bolzano-Bozen"
        Row.IntegerField(2) = 42
        Assert.Equal("A1    Bolzano-Bo42   ", Row.Data)
        Assert.Equal(21, F.RecordLen)
        Assert.True(F.Save)
        Dim Back As New TextFile(D.File("fixed.txt").LongName, TextFile.TextFileFormat.FixedLenght)
        Back.FieldLenghts.AddRange({6, 10, 5})
        Assert.Equal({"A1    ", "Bolzano-Bo", "42   "}, Back.Rows(0).Fields)
        Assert.Equal(42, Back.Rows(0).IntegerField(2))
        ' An empty CSV field reads as no number and no flag.
        Dim Csv As New TextFile(D.File("fields.csv").LongName, TextFile.TextFileFormat.CSV) With {.FieldSeparator = ";"}
        Dim CsvRow = Csv.AddRow("x;")
        Assert.Equal((0.0, False), (CsvRow.DecimalField(1), CsvRow.BooleanField(2)))
        ' A new CSV file without a separator takes ";".
        Dim NewCsv As New TextFile(D.File("new.csv").LongName, TextFile.TextFileFormat.CSV)
        Dim NewRow = NewCsv.AddRow("")
        NewRow(0) = "a"
        NewRow(1) = "b"
        Assert.Equal("a;b", NewRow.Data)
    End Sub

    <Fact>
    Sub RandomRecordFileWithPackedNumbers()
        Dim D = NewDir("random")
        Dim Name = D.File("records.dat").LongName
        Dim R As New TextFile(Name, TextFile.TextFileFormat.Random)
        R.FieldLenghts.AddRange({8, 4, 2, 8, 4})
        For i = 1 To 3
            Dim Row = R.AddRow("")
            Row(0) = "Item" & i
            Row.Convert.IntegerField(1) = If(i = 3, &H9D8F8E80, i * 1000)
            Row.Convert.ShortField(2) = CShort(-i)
            Row.Convert.DoubleField(3) = i / 4
            Row.Convert.SingleField(4) = i * 1.5F
        Next
        Assert.True(R.Save)
        Assert.Equal(3 * 26, System.IO.File.ReadAllBytes(R.FileInfo.FullName).Length)

        Dim Back As New TextFile(Name, TextFile.TextFileFormat.Random)
        Back.FieldLenghts.AddRange({8, 4, 2, 8, 4})
        Assert.Equal(3, Back.Rows.Count)
        Dim Second = Back.Rows.Item(1)
        Assert.Equal("Item2   ", Second(0))
        Assert.Equal(2000, Second.Convert.IntegerField(1))
        Assert.Equal(-2S, Second.Convert.ShortField(2))
        Assert.Equal(0.5, Second.Convert.DoubleField(3))
        Assert.Equal(3.0F, Second.Convert.SingleField(4))
        Second.Convert.IntegerField(1) = 7
        Second.Save()
        Dim Again As New TextFile(Name, TextFile.TextFileFormat.Random)
        Again.FieldLenghts.AddRange({8, 4, 2, 8, 4})
        Assert.Equal(7, Again.Rows(1).Convert.IntegerField(1))
        Assert.Equal(&H9D8F8E80, Again.Rows(2).Convert.IntegerField(1))
        ' A row added before the rows are read comes after the file's records.
        Dim More As New TextFile(Name, TextFile.TextFileFormat.Random)
        More.FieldLenghts.AddRange({8, 4, 2, 8, 4})
        Assert.Equal(3, More.AddRow("").Index)
        ' A record saved before the rows are read goes back in its place.
        Dim Unread As New TextFile(Name, TextFile.TextFileFormat.Random)
        Unread.FieldLenghts.AddRange({8, 4, 2, 8, 4})
        Assert.True(Unread.Save(0))
        Assert.Equal(New Date(2020, 1, 2), TextFile.Converter.CVDate(TextFile.Converter.MKDate(New Date(2020, 1, 2).ToOADate)))
    End Sub

    <Fact>
    Sub CsvTableWithHeaderRow()
        Dim D = NewDir("csvtable")
        System.IO.File.WriteAllLines(Path.Combine(D.DirectoryInfo.FullName, "t.csv"), {"Code;Name;;Code", "1;Rossi;x;a", "2;""Bianchi; Anna"";y;b"})
        Dim T As New cc.NorlaRix.Files.Csv.Table(D.File("t.csv")) With {.HasHeaderRow = True, .Encoding = System.Text.Encoding.UTF8}
        Assert.Equal({"Code", "Name", "Column3", "Code1"}, T.Columns.Keys)
        Assert.Equal(2, T.Rows.Count)
        Assert.Equal("Bianchi; Anna", T.Rows.Item(1).Fields("name").Value)
        T.Rows.Item(0).Fields("column3").Value = "changed"
        Assert.True(T.Save)
        Assert.Equal("1;Rossi;changed;a", System.IO.File.ReadAllLines(Path.Combine(D.DirectoryInfo.FullName, "t.csv"))(1))
    End Sub

    <Fact>
    Sub RandomTableRecords()
        Dim D = NewDir("randomtable")
        Dim T As New cc.NorlaRix.Files.Random.Table(D.File("r.dat"))
        T.Columns("").NewCol("Code", 4)
        T.Columns("").NewCol("Name", 8)
        T.Columns("").NewCol("Amount", 6)
        Assert.Equal(18, T.RecordLen)
        For Each Item In {("A1", "Rossi", "42"), ("B2", "Bianchi-Neri", "-7")}
            Dim Row As New cc.NorlaRix.Files.Random.Row(T, "", "")
            Row.ValueOf("Code") = Item.Item1
            Row.ValueOf("Name") = Item.Item2
            Row.Fields("amount").ZeroValue = Item.Item3
            T.Rows.Add(Row)
        Next
        Assert.True(T.Save)
        Assert.Equal("A1  Rossi   000042B2  Bianchi--00007", D.File("r.dat").Content)
        Dim Back As New cc.NorlaRix.Files.Random.Table(D.File("r.dat"))
        Back.Columns("").NewCol("Code", 4)
        Back.Columns("").NewCol("Name", 8)
        Back.Columns("").NewCol("Amount", 6)
        Assert.Equal(2, Back.Rows.Count)
        Assert.Equal("Bianchi-", Back.Rows.Item(1).Value("Name"))
        Assert.Equal(-7, Back.Rows.Item(1).Fields("amount").IntegerValue)
        ' Saved before its rows are read, a table keeps its records.
        Dim Unread As New cc.NorlaRix.Files.Random.Table(D.File("r.dat"))
        Unread.Columns("").NewCol("Record", 18)
        Assert.True(Unread.Save)
        Assert.Equal("A1  Rossi   000042B2  Bianchi--00007", D.File("r.dat").Content)
        ' A save that the user breaks off reports it.
        AddHandler Back.Progression.ProgressState, Sub(s, e) e.IsBreak = True
        Assert.False(Back.Save)
        ' A record length error is reported on every read.
        D.File("bad.dat").Add("A1  Rossi   000042XYZ")
        Dim Bad As New cc.NorlaRix.Files.Random.Table(D.File("bad.dat"))
        Bad.Columns("").NewCol("Record", 18)
        For i = 1 To 2
            Assert.Equal("Random file record length error on row 1", Assert.Throws(Of Exception)(Function() Bad.Rows).Message)
        Next
    End Sub

    <Fact>
    Sub RandomRecordFileSavedShorterLosesItsOldRecords()
        Dim Name = NewDir("randomshorter").File("records.dat").LongName
        Dim R As New TextFile(Name, TextFile.TextFileFormat.Random)
        R.FieldLenghts.Add(8)
        For Each Item In {"A", "B", "C"}
            Dim Row = R.AddRow("")
            Row(0) = Item
        Next
        Assert.True(R.Save)
        Dim Back As New TextFile(Name, TextFile.TextFileFormat.Random)
        Back.FieldLenghts.Add(8)
        Back.Rows.RemoveAt(2)
        Assert.True(Back.Save)
        Assert.Equal(2 * 8, System.IO.File.ReadAllBytes(Back.FileInfo.FullName).Length)
    End Sub

    <Fact>
    Sub CsvTableSavedUnreadKeepsItsLines()
        Dim D = NewDir("csvunread")
        Dim Lines = {"Code;Name", "1;Rossi"}
        System.IO.File.WriteAllLines(Path.Combine(D.DirectoryInfo.FullName, "t.csv"), Lines)
        Dim T As New cc.NorlaRix.Files.Csv.Table(D.File("t.csv")) With {.HasHeaderRow = True, .Encoding = System.Text.Encoding.UTF8}
        Assert.True(T.Save)
        Assert.Equal(Lines, System.IO.File.ReadAllLines(Path.Combine(D.DirectoryInfo.FullName, "t.csv")))
    End Sub
End Class
