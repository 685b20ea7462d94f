' Shows a dialog for choosing a colour. Fill sets the window title, the prompt and the button
' captions, and substitutes built-in texts when the prompt or title is empty. SetData seeds the
' picker, the OK and Cancel buttons set DialogResult and close, and GetData then reads the chosen
' colour.
Namespace cc.NorlaRix.Control
Public Class InputColorForm


    ''' <summary>
    ''' Holds the picker caption. It is written only by Fill.
    ''' </summary>
    Private cText As String

    Public Sub Fill()
        Fill("")
    End Sub

    ''' <summary>
    ''' Passing an empty title makes the three-argument Fill supply the default.
    ''' </summary>
    Public Sub Fill(ByVal Prompt As String)
        Fill(Prompt, "")

    End Sub


    Public Sub Fill(ByVal Prompt As String, ByVal Title As String)

        ' Only an exactly empty title is replaced, while a caller's non-empty title is kept.
        If Title = "" Then
            Dim t As String = [To].Language("Farbe auswählen", "Scelta colore", "Choose color")
            Title = t
        End If

        Me.Text = Title


        If Prompt = "" Then Prompt = [To].Language("Bitte die Farbe auswählen", "Per favore scegliere il colore", "Please choose the color")

        cText = [To].Language("Farbe", "Colore", "Color")

        ColorPickerButton1.Text = cText

        Cancel_Button.Text = cc.My.Texts.Cancel

        LabelText.Text = Prompt
    End Sub

    ''' <summary>
    ''' Seed the picker before showing the dialog so that GetData returns this colour if the user
    ''' changes nothing.
    ''' </summary>
    Public Sub SetData(ByVal Value As System.Drawing.Color)
        ColorPickerButton1.SelectedColor = Value
    End Sub

    Public Function GetData() As System.Drawing.Color
        ' Returns the picker's colour whichever button closed the form, so callers should check
        ' DialogResult first.
        Return ColorPickerButton1.SelectedColor
    End Function


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ColorPickerButton1_SelectedColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorPickerButton1.SelectedColorChanged

    End Sub
End Class
End Namespace
