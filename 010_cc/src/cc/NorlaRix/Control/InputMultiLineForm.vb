' Edits a block of text in a dialog driven by InputMultiLineFormArgs. SetData configures the form
' and loads the text, OK is enabled only once the text has changed, and GetData writes the edited
' text back to an args object. EditAutoCompleteValues uses this cycle to let the user edit an
' autocomplete list with one entry per line.
Imports System.Windows.Forms
Namespace cc.NorlaRix.Control
    Public Class InputMultiLineForm


        Private Args As InputMultiLineFormArgs


        Private Sub Fill(ByVal Args As InputMultiLineFormArgs)
            Me.Args = Args
            If Not Args.DefaultFormSize.IsEmpty Then Me.Size = Args.DefaultFormSize
            LayoutName = Me.Name & "." & Args.Context
            Text = Args.FormText
            If Text = String.Empty Then Text = cc.My.Texts.Text
            txMultiLine.IsReadOnly = Not Args.IsEditable
            Cancel_Button.Text = cc.My.Texts.Cancel
        End Sub
        Public Sub SetData(ByVal Args As InputMultiLineFormArgs)
            Fill(Args)
            txMultiLine.Value = Args.Value
            txMultiLine.TextBox.SelectionStart = 0 ' Macht in Replace Probleme
            txMultiLine.TextBox.SelectionLength = 0
        End Sub
        Public Sub GetData(ByVal Args As InputMultiLineFormArgs)
            Args.Value = txMultiLine.Value
        End Sub

        Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
            DialogResult = DialogResult.Cancel
            Close()
        End Sub


        Private Sub txMultiLine_AfterValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles txMultiLine.AfterValueChange
            OK_Button.Enabled = txMultiLine.IsChanged
        End Sub

        ''' <summary>
        ''' Returns Nothing when the dialog is cancelled, leaving AutoCompleteValues untouched. On
        ''' OK the passed collection is cleared and refilled in place, and the same entries come
        ''' back as a new StringCollection. The form is disposed in both cases, so it cannot be
        ''' shown again.
        ''' </summary>
        Friend Function EditAutoCompleteValues(ByVal AutoCompleteValues As AutoCompleteStringCollection) As cc.NorlaRix.Text.StringCollection
            Dim R As cc.NorlaRix.Text.StringCollection = Nothing

            Dim ML As New InputMultiLineFormArgs
            ML.Context = Name
            ML.DefaultFormSize = New Size(480, 640)
            ML.FormText = cc.To.Language("Vervollständigungswerte", "Valori di completamento", "Autocomplete values")
            ML.IsEditable = True
            Dim Value As String = String.Empty
            For Each i As String In AutoCompleteValues
                cc.Add.Value(Value, i, vbCrLf)
            Next
            ML.Value = Value
            SetData(ML)
            If ShowDialog() = Windows.Forms.DialogResult.OK Then
                GetData(ML)
                AutoCompleteValues.Clear()
                Dim oStringCollection As New cc.NorlaRix.Text.StringCollection
                ' Splitting on Cr alone leaves the Lf at the start of each following line, and
                ' Trim removes it: "a" & vbCrLf & "b" becomes "a" and "b".
                Dim Values() As String = ML.Value.Split(ControlChars.Cr)
                For Each Value1 As String In Values
                    Value1 = Value1.Trim
                    ' Skips entries that are empty after trimming, so blank lines do not become
                    ' autocomplete values.
                    If Value1 > String.Empty Then
                        AutoCompleteValues.Add(Value1)
                        oStringCollection.Add(Value1)
                    End If
                Next
                R = oStringCollection
            End If
            Dispose()
            Return R
        End Function

    End Class
    Public Class InputMultiLineFormArgs
        Public Context As String
        Public FormText As String
        Public Value As String
        Public DefaultFormSize As Drawing.Size
        ''' <summary>
        ''' Unlike the image args, text is editable unless the caller turns this off.
        ''' </summary>
        Public IsEditable As Boolean = True
    End Class

End Namespace
