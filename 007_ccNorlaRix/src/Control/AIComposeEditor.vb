' A user control for composing an AI prompt from templates and then executing it. Fill stores the
' context, sets the localized texts and loads the compose templates through SetData. SetData seeds
' the prompt box from the selected profile. Picking a template element writes template text into
' the box through a shared helper, and each text change re-enables or disables the buttons. A
' profile change on the context reloads the templates. Fill must run first, because SetData and
' the handlers read Context.
Imports cc.NorlaRix.AI

Namespace Control
Public Class AIComposeEditor
    Inherits UserControl

    Private WithEvents Context As AITextControlContext

    Private AITemplates As cc.NorlaRix.AI.AITemplates

    ''' <summary>
    ''' Assigning the WithEvents field also subscribes this control to the context's
    ''' AfterChangeAIProfile event.
    ''' </summary>
    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        bExecute.Text = AITextControlContext.Texts.Compose
        AiTemplatesControl.Fill(Context)
        SetData(Context.ComposeTemplates)

        Dim German As String = "Wähle links die Parameter aus und vervollständige sie im Textfeld, um der KI möglichst präzise Informationen zu übermitteln."
        Dim Italian As String = "Seleziona i parametri sulla sinistra e completali nel campo di testo per fornire all'AI le informazioni più accurate possibile."
        Dim English As String = "Select parameters on the left and complete them in the text field to provide the AI with the most accurate information."

        lbInfo.Text = cc.To.Language(German, Italian, English)
        bClear.Tooltip = cc.To.Language("Textfeld löschen", "Svuota il campo di testo", "Clear text field")
        bCopy.Tooltip = cc.My.Texts.Copy
        bPastePaste.Tooltip = cc.My.Texts.Paste

        EnableButtons()
    End Sub


    ''' <summary>
    ''' Replaces whatever is in the box: a profile prompt "Write a letter" yields "Write a letter:"
    ''' plus two CRLFs, with the caret placed after them so typing continues there.
    ''' </summary>
    Public Sub SetData(AITemplates As cc.NorlaRix.AI.AITemplates)
        Me.AITemplates = AITemplates

        AiTemplatesControl.SetData(AITemplates)

        txPrompt.Value = Context.SelectedAIProfile.Prompt & ":" & Constants.vbCrLf & Constants.vbCrLf
        txPrompt.TextBox.SelectionStart = txPrompt.Value.Length

    End Sub

    ''' <summary>
    ''' Clearing Context detaches the profile-change handler before the control is disposed.
    ''' </summary>
    Public Sub Quit()
        AiTemplatesControl.Quit()
        Me.Context = Nothing
        MyBase.Dispose()
    End Sub

    Public ReadOnly Property SelectedPrompt As String
        Get
            Return txPrompt.Value
        End Get
    End Property

    ''' <summary>
    ''' Paste is left untouched, since it needs no existing text.
    ''' </summary>
    Private Sub EnableButtons()
        Dim IsEmpty As Boolean = txPrompt.IsEmpty
        bExecute.Enabled = Not IsEmpty
        bCopy.Enabled = Not IsEmpty
        bClear.Enabled = Not IsEmpty
    End Sub
 
    Private Sub AiTemplatesControl_AfterTemplateElementSelect(sender As Object, e As AITemplateElementEventArgs) Handles AiTemplatesControl.AfterTemplateElementSelect

        Dim EmptyPrompt As String = String.Empty
        ' The profile prefix is added only when the box holds nothing but line breaks and spaces
        ' and the profile prompt is non-empty.
        If txPrompt.Value.Replace(Constants.vbCrLf, String.Empty).Trim = String.Empty AndAlso Context.SelectedAIProfile.GetPrompt > String.Empty Then
            EmptyPrompt = Context.SelectedAIProfile.GetPrompt & vbCrLf & vbCrLf
        End If

        Dim Str As String = e.AITemplateElement.Parent.ParentAITemplate.GetPromptText

        ' A trailing space keeps non-empty template text from running into the element text
        ' inserted after it.
        If Str > String.Empty Then
            Str = Str & " "
        End If
        AIProposeEditor.SetPromptTextFromTemplateElement(txPrompt, EmptyPrompt, Str, e)

    End Sub

    Private Sub bExecute_Click(sender As Object, e As EventArgs) Handles bExecute.Click
        RaiseEvent AfterExecuteClick(Me, e)
    End Sub
    Private Sub txPrompt_AfterValueChange(sender As Object, e As EventArgs) Handles txPrompt.AfterValueChange
        EnableButtons()
    End Sub


    Public Event AfterExecuteClick(sender As Object, e As EventArgs)

#Region "Context.AfterChangeAIProfile"
    ''' <summary>
    ''' Reloading re-seeds the prompt box, so any typed text is discarded.
    ''' </summary>
    Private Sub Context_AfterChangeAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterChangeAIProfile
        SetData(Context.ComposeTemplates)
        Me.Refresh()
    End Sub

#End Region

    Private Sub bClear_Click(sender As Object, e As EventArgs) Handles bClear.Click
        txPrompt.Clear()
        txPrompt.Focus()
    End Sub

    Private Sub bCopy_Click(sender As Object, e As EventArgs) Handles bCopy.Click

        ' Copies the selection if there is one, otherwise the whole text; clipboard errors are
        ' swallowed so the click never throws.
        Try
            If txPrompt.TextBox.SelectedText > String.Empty Then
                Global.cc.NorlaRix.My.Computer.Clipboard.SetText(txPrompt.TextBox.SelectedText)
            Else
                Global.cc.NorlaRix.My.Computer.Clipboard.SetText(txPrompt.TextBox.Text)
            End If

        Catch ex As Exception

        End Try


    End Sub
    Private Sub bPastePaste_Click(sender As Object, e As EventArgs) Handles bPastePaste.Click
        txPrompt.TextBox.Paste()
        txPrompt.Focus()
    End Sub


End Class
End Namespace
