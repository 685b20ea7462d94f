Imports cc.NorlaRix.AI
Imports DevComponents.DotNetBar

Namespace Control
''' <summary>
''' The profiles as a column of buttons, the selected one checked; a click on a profile selects it,
''' on the empty last entry asks for a new profile.
''' </summary>
Public Class AIProfileElementsEditor
    Inherits ItemPanel

    Private WithEvents Context As AITextControlContext
    Private AIProfiles As AIProfiles

    Public Event AfterProfileSelect(sender As Object, e As AIProfileEventArgs)
    Public Event AfterNewProfileClick(sender As Object, e As AIProfileEventArgs)

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
    End Sub

    Public Sub Clear()
        AIProfiles = Nothing
        Items.Clear()
    End Sub

    Public Sub SetData(AIProfiles As AIProfiles)
        Clear()
        Me.AIProfiles = AIProfiles
        BackColor = AITextControlContext.Colors.ProfileContainerBC
        BeginInit()
        For Each P As AIProfile In AIProfiles
            Dim B As New ButtonItem(P.Name, If(P.IsEmpty, "+ " & AIProfile.DefaultText, P.Text)) With {
                .Tag = P, .ForeColor = AITextControlContext.Colors.ProfileElementLabelFC, .Tooltip = P.Prompt}
            AddHandler B.Click, AddressOf Profile_Click
            Items.Add(B)
        Next
        EndInit()
        SetSelectedStyle()
    End Sub

    Public Sub Quit()
        Clear()
        Context = Nothing
    End Sub

    ''' <summary>
    ''' Checks the button of the context's selected profile.
    ''' </summary>
    Public Sub SetSelectedStyle()
        For Each B As ButtonItem In Items.OfType(Of ButtonItem)
            B.Checked = B.Tag Is Context.SelectedAIProfile
        Next
    End Sub

    Private Sub Profile_Click(sender As Object, e As EventArgs)
        Dim P As AIProfile = DirectCast(DirectCast(sender, ButtonItem).Tag, AIProfile)
        If P.IsEmpty Then
            RaiseEvent AfterNewProfileClick(Me, New AIProfileEventArgs(P))
        Else
            RaiseEvent AfterProfileSelect(Me, New AIProfileEventArgs(P))
        End If
    End Sub

    Private Sub Context_AfterEditAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterEditAIProfile
        If AIProfiles IsNot Nothing Then SetData(AIProfiles)
    End Sub

    Private Sub Context_AfterChangeAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterChangeAIProfile
        SetSelectedStyle()
    End Sub
End Class
End Namespace
