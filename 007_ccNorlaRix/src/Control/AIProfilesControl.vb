' Wraps a profile elements editor, passing each call straight through to it and re-raising its
' profile events. Re-raised events carry this control as the sender, with the inner editor's
' arguments unchanged.
Imports cc.NorlaRix.AI

Namespace Control
Public Class AIProfilesControl

    Dim Context As AITextControlContext

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context

        Me.AiProfileElementsEditor.Fill(Me.Context)
    End Sub
    Public Sub Clear()
        AiProfileElementsEditor.Clear()
    End Sub

    Public Sub SetData(AIProfiles As AiProfiles)
        ' The editor is cleared before the new profiles are loaded.
        Clear()
        AiProfileElementsEditor.SetData(AIProfiles)
    End Sub

    Public Sub Quit()
        ' The inner editor quits before this control is disposed.
        AiProfileElementsEditor.Quit()

        Me.Dispose()
    End Sub

    Public Sub SetSelectedStyle()

        AiProfileElementsEditor.SetSelectedStyle()

    End Sub

    Public Event AfterProfileSelect(sender As Object, e As AIProfileEventArgs)

    Public Event AfterNewProfileClick(sender As Object, e As AIProfileEventArgs)

    Private Sub AiProfileElementsEditor_AfterProfileSelect(sender As Object, e As AIProfileEventArgs) Handles AiProfileElementsEditor.AfterProfileSelect
        RaiseEvent AfterProfileSelect(Me, e)
    End Sub

    Private Sub AiProfileElementsEditor_AfterNewProfileClick(sender As Object, e As AIProfileEventArgs) Handles AiProfileElementsEditor.AfterNewProfileClick
        RaiseEvent AfterNewProfileClick(Me, e)
    End Sub

End Class
End Namespace
