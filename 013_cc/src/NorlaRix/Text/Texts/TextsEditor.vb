Option Compare Text
Namespace NorlaRix.Text.Texts
''' <summary>
''' Shows the application texts: every *.Texts file of the executing directory with its assemblies,
''' components, languages and texts as a tree.
''' </summary>
Public Class TextsEditor

    Sub Fill()
        ' Cleared first, so a repeated Fill replaces the earlier tree.
        TreeView1.Nodes.Clear()

        For Each File As NorlaRix.Data.File In NorlaRix.Application.Directories.ExecutingDirectory.Files("*.Texts")
            Dim Box As New NorlaRix.Data.DataBox("TextProvider", File.LongName)
            FillNodes(TreeView1.Nodes.Add(File.Name).Nodes, Box)
        Next

    End Sub

    ''' <summary>
    ''' One node per box; a box with a text shows it after its name, the user text first.
    ''' </summary>
    Private Sub FillNodes(ByVal Nodes As System.Windows.Forms.TreeNodeCollection, ByVal Box As NorlaRix.Data.DataBox)
        For Each B As NorlaRix.Data.DataBox In Box.Boxes
            Dim Text As String = B.Value("User")
            If Text = "" Then Text = B.Value("Text")
            If Text > "" Then Text = B.Name & ": " & Text Else Text = B.Name
            FillNodes(Nodes.Add(Text).Nodes, B)
        Next
    End Sub

End Class
End Namespace
