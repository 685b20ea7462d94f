' Dialog that asks the user for one decimal number. A caller runs Fill to set the prompt and
' title, may seed the value with SetData, shows the form modally, and reads GetData when the
' result is OK.
Namespace cc.NorlaRix.Control
Public Class InputNumberForm

#Region " fill"
    Public Sub Fill()
        Fill("")
    End Sub

    Public Sub Fill(ByVal Prompt As String)
        Fill(Prompt, "")
    End Sub

    ''' <summary>
    ''' The shorter overloads pass empty strings. An empty prompt or title is replaced by a
    ''' three-language default picked through [To].Language.
    ''' </summary>
    Public Sub Fill(ByVal Prompt As String, ByVal Title As String)
        If Title = "" Then
            Title = [To].Language("Wert eingeben", "Immissione valore", "Value input")
        End If
        Me.Text = Title
        If Prompt = "" Then
            Prompt = [To].Language("Bitte den Wert eingeben", "Per favore immettere il valore", "Please enter the value")
        End If
        Me.Cancel_Button.Text = cc.My.Texts.Cancel
        Me.lbInfo.Text = Prompt
    End Sub
#End Region

    Public Sub SetData(Value As Decimal)
        Me.txNumber.Value = Value
    End Sub

    Public Function GetData() As Decimal
        Return Me.txNumber.Value
    End Function

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
