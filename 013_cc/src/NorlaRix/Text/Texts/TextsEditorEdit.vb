Option Compare Text
Namespace NorlaRix.Text.Texts
Public Class TextsEditorEdit

    Dim Files As ArrayList

    Sub Fill()
        ' A new list on each call, so a repeated Fill replaces earlier files instead of appending
        ' duplicates.
        Files = New ArrayList

        For Each File As NorlaRix.Data.File In NorlaRix.Application.Directories.ExecutingDirectory.Files("*.Texts")
            Files.Add(File)
        Next

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
