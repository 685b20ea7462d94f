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

    Private Provider As TextProvider
    Private AssemblyId, ComponentId, TextId As String

    ''' <summary>
    ''' Shows one text of the provider: per language (DE, IT, EN) its original text and the user's
    ''' new text, which TextConsumer then returns in its place.
    ''' </summary>
    Sub Fill(ByVal Provider As TextProvider, ByVal AssemblyId As String, ByVal ComponentId As String, ByVal TextId As String)
        Me.Provider = Provider
        Me.AssemblyId = AssemblyId
        Me.ComponentId = ComponentId
        Me.TextId = TextId
        TextBox1.Text = Language("DE").DefText(TextId)
        TextBox3.Text = Language("IT").DefText(TextId)
        TextBox5.Text = Language("EN").DefText(TextId)
        TextBox2.Text = Language("DE").UserText(TextId)
        TextBox4.Text = Language("IT").UserText(TextId)
        TextBox6.Text = Language("EN").UserText(TextId)
    End Sub

    Private Function Language(ByVal ISO As String) As Languages
        Return Provider.Language(AssemblyId, ComponentId, ISO)
    End Function

    ''' <summary>
    ''' Empty new values give the original texts back once saved.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox2.Text = ""
        TextBox4.Text = ""
        TextBox6.Text = ""
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Language("DE").UserText(TextId) = TextBox2.Text
        Language("IT").UserText(TextId) = TextBox4.Text
        Language("EN").UserText(TextId) = TextBox6.Text
        Provider.Save()
    End Sub
End Class
End Namespace
