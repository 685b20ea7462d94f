' Writes FilesIndex.Txt into an emptied InstallTest folder, with one GetLine entry for each Pack
' file plus the EULA and Anleitung PDFs, and then shows that folder.
Imports System.IO

Class IndexCreator


    Public Sub CreateIndexFile()
        Dim dir As New cc.NorlaRix.Data.Dir("I:\CC\NorlaRix\AI\Dokumente\Install\Pack")
        Dim dTarget As New cc.NorlaRix.Data.Dir("I:\CC\NorlaRix\AI\Dokumente\Install\InstallTest")

        dTarget.DeleteAllFiles()

        Dim Temp As String
        Temp = String.Empty
        For Each f As cc.NorlaRix.Data.File In dir.Files
            Temp = Temp & GetLine(f) & vbNewLine
        Next

        Dim EULA As New cc.NorlaRix.Data.File("I:\CC\NorlaRix\AI\Dokumente\EULA\EULA_AGB.pdf")
        Temp = Temp & GetLine(EULA) & vbNewLine

        Dim Anleitung As New cc.NorlaRix.Data.File("I:\CC\NorlaRix\AI\Dokumente\EULA\Anleitung.pdf")
        Temp = Temp & GetLine(Anleitung) & vbNewLine

        Dim tFile As cc.NorlaRix.Data.File = dTarget.File("FilesIndex.Txt")
        tFile.Content = Temp

        dTarget.Show()
    End Sub

    Private Function GetLine(File As cc.NorlaRix.Data.File) As String
        ' Each line reads name/length/OA date. The comma swap turns a German-formatted 45000,5
        ' into 45000.5, which Val on the reading side parses whole instead of stopping at the
        ' comma.
        Return File.Name & "/" & File.Length.ToString & "/" & File.LastTime.ToOADate.ToString.Replace(",", ".")
    End Function

End Class
