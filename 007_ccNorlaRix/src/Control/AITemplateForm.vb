' Edits one AI template in a dialog and lets the user reorder it among its siblings, add a sibling
' or delete it. Fill must run first to store the context and set the captions. SetData then copies
' the sibling list into cloneTemplates, and up/down moves reorder only that copy. GetData writes
' the copy back to the parent only after a move, then lets the editor write its fields.
' DialogResult starts as Cancel and becomes OK on save, add, delete or a confirmed close.
Imports cc.NorlaRix.AI

Namespace Control
Public Class AITemplateForm
    Dim Context As AITextControlContext
    Dim cloneTemplates As AITemplates
    Dim WasMoved As Boolean
    Dim AITemplate As AI.AITemplate

    Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        Text = AITemplate.DefaultText
        bSave.Text = cc.My.Texts.Save
        Dim dt As String = AITemplate.DefaultText
        bAdd.Text = [To].Language($"{dt} hinzufügen", $"Aggiungere un {dt}?", $"Add a {dt}")
        bDelete.Text = [To].Language($"Die {dt} löschen", $"Cancellare il {dt}?", $"Delete the {dt}")
        bCancel.Text = cc.My.Texts.Close
        AITemplateEditor1.Fill(Context)
        SetButtonBC()
        EnableButtons()
        SetLayout(Name)
        DialogResult = DialogResult.Cancel
    End Sub
    Sub SetData(AITemplate As AI.AITemplate)
        Me.AITemplate = AITemplate
        ' The copy keeps the parent's order untouched until GetData, so closing without saving
        ' discards any moves.
        cloneTemplates = New AI.AITemplates(Context, AITemplate.Parent.ParentAIProfile)
        cloneTemplates.AddRange(AITemplate.Parent)
        AITemplateEditor1.SetData(AITemplate)
        hMoveText()
        EnableButtons()
    End Sub

    Sub GetData(AITemplate As AI.AITemplate)
        If WasMoved Then
            ' Clear then AddRange replaces the parent's order with the copy's. Add and delete
            ' change both lists, so the two hold the same members.
            AITemplate.Parent.Clear()
            AITemplate.Parent.AddRange(cloneTemplates)
        End If
        AITemplateEditor1.GetData(AITemplate)
    End Sub

    Sub Quit()
        AITemplateEditor1.Quit()
        Me.Dispose()
    End Sub

    Private Sub EnableButtons()
        ' Save is enabled only when something moved or the editor changed, and validation reports
        ' no error.
        Dim va As Validation = AITemplateEditor1.AddErrors(Nothing)
        bSave.SetData(va)
        bSave.Enabled = (WasMoved OrElse AITemplateEditor1.IsChanged) AndAlso Not va.HasError
        If AITemplate IsNot Nothing Then
            Dim noValue As Boolean = AITemplate.Text = String.Empty
            Dim isProposeTemplate As Boolean = AITemplate.Parent Is Context.ProposeTemplates
            Dim isTranslateTemplate As Boolean = AITemplate.Parent Is Context.TranslateTemplates
            bAdd.Visible = Not noValue AndAlso Not isTranslateTemplate AndAlso Not isProposeTemplate AndAlso Not AITemplate.IsEmpty
            ' The string comparison is true for any non-empty text. Requiring more than one
            ' sibling means this dialog never empties the parent list.
            bDelete.Visible = AITemplate.Text > String.Empty AndAlso AITemplate.Parent.Count > 1
            bUp.Visible = Not noValue AndAlso cloneTemplates.Count > 1
            bDown.Visible = Not noValue AndAlso cloneTemplates.Count > 1
            Dim i As Integer = cloneTemplates.IndexOf(AITemplate)
            ' For example, with three templates, index 0 disables Up, and index 2 disables Down.
            bUp.Enabled = i > 0
            bDown.Enabled = i < cloneTemplates.Count - 1
        End If
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles bSave.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub bAdd_Click(sender As Object, e As EventArgs) Handles bAdd.Click
        Dim newTemplate As AI.AITemplate = New AI.AITemplate(AITemplate.Parent)
        ' The template is added to both lists only when Edit returns True. The dialog stays open,
        ' but its result becomes OK.
        If newTemplate.Edit Then
            AITemplate.Parent.Add(newTemplate)
            cloneTemplates.Add(newTemplate)
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub bDelete_Click(sender As Object, e As EventArgs) Handles bDelete.Click
        Dim dt As String = AI.AITemplate.DefaultText
        Dim m As String = [To].Language($"Soll die {dt} gelöscht werden?", $"Cancellare il {dt}?", $"Do you want to delete the {dt}")
        If [Do].Msg(m, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            AITemplate.Parent.Remove(AITemplate)
            cloneTemplates.Remove(AITemplate)
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub bUp_Click(sender As Object, e As EventArgs) Handles bUp.Click
        WasMoved = True
        Dim i = cloneTemplates.IndexOf(AITemplate)
        cloneTemplates.Remove(AITemplate)
        ' Up is enabled only when i > 0, so i - 1 is a valid slot. For example, B,A,C with A at
        ' index 1 becomes A,B,C.
        cloneTemplates.Insert(i - 1, AITemplate)
        hMoveText()
        EnableButtons()
    End Sub
    Private Sub bDown_Click(sender As Object, e As EventArgs) Handles bDown.Click
        WasMoved = True
        Dim i = cloneTemplates.IndexOf(AITemplate)
        cloneTemplates.Remove(AITemplate)
        ' Down is enabled only when i < Count - 1, so after the removal i + 1 is at most the new
        ' count. For example, A,B,C moving A becomes B,A,C.
        cloneTemplates.Insert(i + 1, AITemplate)
        hMoveText()
        EnableButtons()
    End Sub
    Sub hMoveText()
        Dim i As Integer = cloneTemplates.IndexOf(AITemplate)
        If i > 0 Then
            ' The captions show the 1-based position the template would move to. Up lands at index
            ' i - 1, which is position i, and Down lands at index i + 1, which is position i + 2.
            ' For example, index 1 of 3 gives "position 1" and "position 3".
            bUp.Text = [To].Language("Nach oben (Position ", "Verso l'alto (posizione ", "Move up (position ") & i & ")"
        Else
            bUp.Text = [To].Language("Nach oben", "Verso l'alto", "Move up")
        End If
        If i < cloneTemplates.Count - 1 Then
            bDown.Text = [To].Language("Nach unten (Position ", "Verso basso (posizione ", "Move down (position ") & i + 2 & ")"
        Else
            bDown.Text = [To].Language("Nach unten", "Verso basso", "Move down")
        End If
    End Sub

    Private Sub bCancel_Click(sender As Object, e As EventArgs) Handles bCancel.Click
        Close()
    End Sub

    Private Sub AITemplateForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The user is asked only when the editor changed and no OK result is set yet. Yes keeps
        ' the form open if Save is disabled. No closes with Cancel.
        If AITemplateEditor1.IsChanged AndAlso DialogResult <> DialogResult.OK Then
            Dim m As String = [To].Language("Sollen die Änderungen gespeichert werden", "Salvare le modifiche", "Do you want to save the changes")
            Select Case [Do].Msg(m, MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                Case MsgBoxResult.Yes
                    If bSave.Enabled Then
                        DialogResult = DialogResult.OK
                    Else
                        e.Cancel = True
                    End If
            End Select
        End If
    End Sub

    Private Sub AITemplateEditor1_AfterValueChange(sender As Object, e As EventArgs) Handles AITemplateEditor1.AfterValueChange
        EnableButtons()
    End Sub
    ''' <summary>
    ''' Gives these buttons the form's background colour.
    ''' </summary>
    Private Sub SetButtonBC()
        bAdd.BackColor = BackColor
        bCancel.BackColor = BackColor
        bUp.BackColor = BackColor
        bDown.BackColor = BackColor
    End Sub
End Class
End Namespace
