' Shows a dialog for editing one AI profile, and for adding, deleting and reordering it among its
' sibling profiles. Fill must run first to store the context and set the captions. SetData then
' loads the profile into the embedded editor and copies the parent list into cloneProfiles. Up and
' down moves change only that copy, and GetData writes the copy back into the parent only when a
' move happened, before taking the editor's values. EnableButtons runs again after each edit or
' move to update the Save button and which buttons are shown.
Namespace Control
Public Class AIProfileForm

    Private Context As AITextControlContext
    Private cloneProfiles As AI.AIProfiles
    ''' <summary>
    ''' Set by either move button; it enables Save even when the editor has no changes, and makes
    ''' GetData replace the parent's order.
    ''' </summary>
    Private WasMoved As Boolean
    Private AIProfile As AI.AIProfile

    Public Sub Fill(ByVal Context As AITextControlContext)
        Me.Context = Context
        Me.Text = AI.AIProfile.DefaultText
        Me.bSave.Text = cc.My.Texts.Save
        Me.bAdd.Text = [To].Language("Profil hinzufügen", "Aggiungere un Profilo", "Add a Profilo")
        Me.bDelete.Text = [To].Language("Das Profil?löschen", "Cancellare?il Profilo", "Delete the?Profile").Replace("?", vbCrLf)
        Me.bCancel.Text = cc.My.Texts.Close
        Me.AIProfileEditor1.Fill(Context)
        Me.SetButtonBC()
        Me.EnableButtons()
        SetLayout(Me.Name)
        ' Starts as Cancel, so closing by any route other than Save, Add or Delete reports Cancel
        ' to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub SetData(ByVal AIProfile As AI.AIProfile)
        Me.AIProfile = AIProfile
        ' Moves work on this copy, so the parent list keeps its order until GetData runs.
        cloneProfiles = New AI.AIProfiles(Me.Context)
        cloneProfiles.AddRange(AIProfile.Parent)
        Me.AIProfileEditor1.SetData(AIProfile)
        hMoveText()
        EnableButtons()
    End Sub
    Public Sub GetData(ByVal AIProfile As AI.AIProfile)
        If WasMoved Then
            ' The parent is cleared and refilled in place rather than replaced, so anything
            ' holding that list sees the new order.
            AIProfile.Parent.Clear()
            AIProfile.Parent.AddRange(cloneProfiles)
        End If
        Me.AIProfileEditor1.GetData(AIProfile)
    End Sub

    Public Sub Quit()
        Me.AIProfileEditor1.Quit()
        Me.Dispose()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSave.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        Dim AIProfile As New AI.AIProfile(Me.AIProfile.Parent)
        If AIProfile.Edit Then
            ' The new profile goes into both lists, so a later copy-back in GetData keeps it.
            ' DialogResult becomes OK without closing the form, and this also stops the
            ' unsaved-changes prompt on close.
            Me.AIProfile.Parent.Add(AIProfile)
            Me.cloneProfiles.Add(AIProfile)
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub bDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDelete.Click
        Dim AIProfileText As String = AI.AIProfile.DefaultText
        Dim mymsg As String = [To].Language(
            String.Format("Soll die {0} gelöscht werden?", AIProfileText),
            String.Format("Cancellare il {0}?", AIProfileText),
            String.Format("Do you want to delete the {0}", AIProfileText))
        If [Do].Msg(mymsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The profile is removed from both lists. If it was the selected one, the selection
            ' falls back to the first entry of the context's profile list.
            Me.AIProfile.Parent.Remove(AIProfile)
            Me.cloneProfiles.Remove(AIProfile)
            If Context.SelectedAIProfile Is AIProfile Then
                Context.SelectedAIProfile = Context.AIProfiles(0)
            End If
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub bUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bUp.Click
        WasMoved = True
        Dim i As Integer = Me.cloneProfiles.IndexOf(AIProfile)
        Me.cloneProfiles.Remove(AIProfile)
        ' The profile is removed and reinserted one slot earlier. For example, at index 2 it is
        ' removed and inserted at index 1. The button is enabled only when the index is above 0.
        Me.cloneProfiles.Insert(i - 1, AIProfile)
        hMoveText()
        EnableButtons()
    End Sub

    Private Sub bDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDown.Click
        WasMoved = True
        Dim i As Integer = Me.cloneProfiles.IndexOf(AIProfile)
        Me.cloneProfiles.Remove(AIProfile)
        Me.cloneProfiles.Insert(i + 1, AIProfile)
        hMoveText()
        EnableButtons()
    End Sub

    Private Sub hMoveText()
        Dim i As Integer = Me.cloneProfiles.IndexOf(AIProfile)
        If i > 0 Then
            ' Captions show 1-based target positions. For a profile at index 2, Up shows position
            ' 2 (i) and Down shows position 4 (i + 2).
            Me.bUp.Text = [To].Language("Nach oben (Position ", "Verso l'alto (posizione ", "Move up (position ") & i & ")"
        Else
            Me.bUp.Text = [To].Language("Nach oben", "Verso l'alto", "Move up")
        End If
        If i < Me.cloneProfiles.Count - 1 Then
            Me.bDown.Text = [To].Language("Nach unten (Position ", "Verso basso (posizione ", "Move down (position ") & (i + 2) & ")"
        Else
            Me.bDown.Text = [To].Language("Nach unten", "Verso basso", "Move down")
        End If
    End Sub

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        Me.Close()
    End Sub

    Private Sub AIProfileForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt appears only when the editor holds changes and no button has already set OK.
        If Me.AIProfileEditor1.IsChanged AndAlso Not (Me.DialogResult = DialogResult.OK) Then
            Dim mymsg As String = [To].Language("Sollen die Änderungen gespeichert werden", "Salvare le modifiche", "Do you want to save the changes")
            Select Case [Do].Msg(mymsg, MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                Case MsgBoxResult.Yes
                    ' Answering Yes saves only if Save is enabled, meaning the input is valid.
                    ' Otherwise the form stays open. Answering No closes it with Cancel.
                    If Me.bSave.Enabled Then
                        Me.DialogResult = DialogResult.OK
                    Else
                        e.Cancel = True
                    End If
            End Select
        End If
    End Sub

    Private Sub AIProfileEditor1_AfterValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles AIProfileEditor1.AfterValueChange
        EnableButtons()
    End Sub

    Private Sub AIProfileForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub EnableButtons()
        ' The editor's validation result drives the Save button's state and whether it is enabled.
        Dim val As Validation = Me.AIProfileEditor1.AddErrors(Nothing)
        bSave.SetData(val)
        bSave.Enabled = (WasMoved OrElse Me.AIProfileEditor1.IsChanged) AndAlso Not val.HasError
        If AIProfile IsNot Nothing Then
            ' A profile with empty Text is treated as the root, which cannot be used to add a
            ' profile or be moved.
            Dim isRoot As Boolean = AIProfile.Text = String.Empty
            bAdd.Visible = Not isRoot AndAlso Not AIProfile.IsEmpty
            ' Delete is offered only when the parent holds more than two profiles.
            bDelete.Visible = AIProfile.Text > String.Empty AndAlso AIProfile.Parent.Count > 2
            bUp.Visible = Not isRoot AndAlso cloneProfiles.Count > 1
            bDown.Visible = Not isRoot AndAlso cloneProfiles.Count > 1
            Dim i As Integer = cloneProfiles.IndexOf(AIProfile)
            bUp.Enabled = i > 0
            ' With 4 profiles, Down is enabled only for indexes 0 and 1.
            bDown.Enabled = i < cloneProfiles.Count - 2
        End If
    End Sub

    Private Sub SetButtonBC()
        bAdd.BackColor = Me.BackColor
        bCancel.BackColor = Me.BackColor
        bUp.BackColor = Me.BackColor
        bDown.BackColor = Me.BackColor
    End Sub

End Class
End Namespace
