Imports cc.NorlaRix.AI

Namespace Control
''' <summary>
''' The fields of a profile: its name, the prompt put before its requests, and the prompt that
''' starts an improvement (the text of its improve templates).
''' </summary>
Public Class AIProfileEditor
    Inherits UserControl

    Friend WithEvents txText As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 120}
    Friend WithEvents txPrompt As New MultiLineControl With {.Dock = DockStyle.Top, .Height = 240, .LabelWidth = 120}
    Friend WithEvents txProposePrompt As New MultiLineControl With {.Dock = DockStyle.Fill, .LabelWidth = 120}

    Public Event AfterValueChange(sender As Object, e As EventArgs)

    Public Sub New()
        Controls.Add(txProposePrompt)
        Controls.Add(txPrompt)
        Controls.Add(txText)
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        txText.LabelText = cc.My.Texts.Name
        txPrompt.LabelText = "Prompt"
        txProposePrompt.LabelText = AITextControlContext.Texts.Propose
    End Sub

    Public Sub SetData(AIProfile As AIProfile)
        txText.Value = AIProfile.Text
        txPrompt.Value = AIProfile.Prompt
        txProposePrompt.Value = AIProfile.ProposeTemplates.PromptText
        txText.SetSaved()
        txPrompt.SetSaved()
        txProposePrompt.SetSaved()
    End Sub

    Public Sub GetData(AIProfile As AIProfile)
        AIProfile.Text = txText.Value.Trim
        AIProfile.Prompt = txPrompt.Value
        AIProfile.ProposeTemplates.PromptText = txProposePrompt.Value
    End Sub

    Public ReadOnly Property IsChanged As Boolean
        Get
            Return txText.IsChanged OrElse txPrompt.IsChanged OrElse txProposePrompt.IsChanged
        End Get
    End Property

    ''' <summary>
    ''' A profile needs a name.
    ''' </summary>
    Public Function AddErrors(Parent As Validation) As Validation
        Dim V As Validation = If(Parent Is Nothing, New Validation(AIProfile.DefaultText), Parent.AddChild(AIProfile.DefaultText))
        If txText.IsEmpty Then V.AddChild(txText, txText.LabelText).SetEmptyField()
        Return V
    End Function

    Public Sub Quit()
        Dispose()
    End Sub

    Private Sub Field_AfterValueChange(sender As Object, e As EventArgs) Handles txText.AfterValueChange, txPrompt.AfterValueChange, txProposePrompt.AfterValueChange
        RaiseEvent AfterValueChange(Me, e)
    End Sub
End Class
End Namespace
