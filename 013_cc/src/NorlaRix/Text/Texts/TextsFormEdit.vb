' Shows a modal dialog around a text editor: the three-argument Fill loads the editor from the
' consumer's provider and assembly name with the given component and text ids, then shows the
' dialog; OK and Cancel set the returned result and close it.
Imports cc.NorlaRix.Data

Namespace NorlaRix.Text.Texts
Public Class TextsFormEdit

    Public Function Fill() As System.Windows.Forms.DialogResult
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Edits the text TextId of a component of the consumer's assembly.
    ''' </summary>
    Public Function Fill(ByVal Consumer As TextConsumer, ByVal ComponentId As String, ByVal TextId As String) As System.Windows.Forms.DialogResult
        ' Loading happens before showing, since ShowDialog blocks until the form closes.
        TextsEditorEdit1.Fill(Consumer.Provider, Consumer.AssemblyName, ComponentId, TextId)
        Return Fill()
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TextsEditor1_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
