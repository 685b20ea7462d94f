' A user control for choosing or typing a target language and passing the execute click on to its
' host. Fill must run first: it stores the context, restores the last language for this layout and
' loads the context's translate templates into the embedded template editor. Picking a template
' element copies its text into the language field, and each value change re-checks the execute
' button. A profile change on the context reloads the templates, and Quit saves the language and
' disposes the control.
Imports cc.NorlaRix.AI
Imports cc.NorlaRix

Namespace Control
Public Class AITranslateEditor

    Public Sub Fill(Context As AITextControlContext)

        Me.Context = Context

        Me.bExecute.Text = AITextControlContext.Texts.Translate
        Me.txLangauge.LabelText = cc.To.Language(
            "Übersetzen nach",
            "Tradurre in",
            "Translate to"
        )
        ' The key is the layout id plus ".Language", the same key Quit writes back to.
        Me.txLangauge.Value = cc.My.LayoutMaster.TextValue(Me.Context.LayoutId & ".Language")

        Me.AiTemplateElementsEditor.Fill(Context)

        SetData(Context.TranslateTemplates)

        lbInfo.Text = cc.To.Language(
            "Wähle links die Sprache aus oder trage sie im Textfeld ein.",
            "Seleziona la lingua a sinistra o inseriscila nel campo di testo.",
            "Select the language on the left or enter it in the text field."
           )

        EnableButtons()

    End Sub

    Dim AITemplates As AITemplates

    Private WithEvents Context As AITextControlContext

    Public Sub SetData(AITemplates As AI.AITemplates)
        Me.AITemplates = AITemplates

        Me.AiTemplateElementsEditor.SetData(AITemplates)

    End Sub

    Public Sub Quit()

        cc.My.LayoutMaster.TextValue(Context.LayoutId & ".Language") = Me.txLangauge.Value

        Me.AiTemplateElementsEditor.Quit()

        Me.Context = Nothing

        Me.Dispose()

    End Sub

    Private Sub EnableButtons()

        ' The button is disabled while the field is empty, and the field's value-change handler
        ' keeps this state current.
        bExecute.Enabled = Not (txLangauge.IsEmpty)

    End Sub

    Public ReadOnly Property SelectedLanguage As String
        Get
            Return Me.txLangauge.Value
        End Get
    End Property

    '-- - Ereignisse
    Private Sub AiTemplateElementsEditor_AfterTemplateElementSelect(sender As Object, e As AITemplateElementEventArgs) Handles AiTemplateElementsEditor.AfterTemplateElementSelect

        txLangauge.Value = e.AITemplateElement.Text

    End Sub

    Private Sub txLangauge_AfterValueChange(sender As Object, e As EventArgs) Handles txLangauge.AfterValueChange
        EnableButtons()
    End Sub

    '-- - Ereigniss

    Public Event AfterExecuteClick(sender As Object, e As EventArgs)

    Private Sub bExecute_Click(sender As Object, e As EventArgs) Handles bExecute.Click

        ' The control does no translating itself. It only forwards the click, with itself as
        ' sender.
        RaiseEvent AfterExecuteClick(Me, e)

    End Sub

    Private Sub Context_AfterChangeAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterChangeAIProfile

        SetData(Context.TranslateTemplates)

        Me.Refresh()

    End Sub

End Class
End Namespace
