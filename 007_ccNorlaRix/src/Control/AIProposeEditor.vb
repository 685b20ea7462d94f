' A user control for composing an AI prompt. Fill sets the labels and buttons in German, Italian
' or English and loads either propose or chat templates into the template picker. Elements picked
' there are merged into the multi-line prompt box. Fill must run first, because it stores the
' Context that the handlers and the open and save buttons read, and Quit must run before disposal.
' Execute raises AfterExecuteClick, and callers then read SelectedPrompt.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports cc.NorlaRix.AI

Namespace Control
Public Class AIProposeEditor
    ''' <summary>
    ''' Must be set before Fill. It selects chat or propose templates, restyles the execute button,
    ''' and decides whether the open and save panel stays visible.
    ''' </summary>
    Public IsChatBound As Boolean
    ''' <summary>
    ''' Kopie des übergebenen AITemplates
    ''' </summary>
    Private AITemplates As AITemplates

    Public Shadows Sub Fill(Context As AITextControlContext)
        Me.Context = Context

        bExecute.Text = AITextControlContext.Texts.Propose

        AiTemplatesControl.Fill(Context)
        If Not IsChatBound Then
            SetData(Context.ProposeTemplates)
        Else
            SetData(Context.ChatTemplates)

            bExecute.Image = Global.cc.NorlaRix.My.Resources.paper_jet232is
            bExecute.Text = [To].Language("Senden", "Invia", "Send")
            bExecute.Tooltip = [To].Language("Die Aufforderung senden", "Invia il commando", "Send the prompt")
        End If

        Dim sDE = "Wähle links Parameter aus und formuliere im Textfeld eine möglichst präzise Anweisung für die KI."
        Dim sIT = "Seleziona i parametri a sinistra e forma nel campo di testo un'istruzione il più precisa possibile per l'IA."
        Dim sEN = "Select parameters on the left and form a precise instruction for the AI in the text field."
        lbInfo.Text = [To].Language(sDE, sIT, sEN)

        bClear.Tooltip = [To].Language("Textfeld löschen", "Svuota il campo di testo", "Clear text field")
        bCopy.Tooltip = cc.My.Texts.Copy
        bPastePaste.Tooltip = cc.My.Texts.Paste
        If IsChatBound Then
            bOpen.Tooltip = [To].Language("öffne eine Chat Parameter Vorlage", "aprire un modello di parametri Chat ", "open a Chat parameter template")
            bSaveAs.Tooltip = [To].Language("die aktuelle Chat Parameter Vorlage speichern als", "salva il modello di parametri Chat attivo con nome", "save the active Chat parameter template as")
        Else
            ' Without chat there is nothing to open or save, so the panel is hidden and the
            ' template picker fills the whole client height.
            panelTemplesTop.Visible = False
            AiTemplatesControl.Top = 0
            AiTemplatesControl.Height = ClientRectangle.Height
        End If

        EnableButtons()
    End Sub

    ''' <summary>
    ''' Declared WithEvents so AfterChangeAIProfile is handled; setting it to Nothing in Quit
    ''' detaches that handler.
    ''' </summary>
    Private WithEvents Context As AITextControlContext
    Public Sub SetData(AITemplates As AITemplates)
        Me.AITemplates = AITemplates

        AiTemplatesControl.SetData(AITemplates)
        ' The comparison is true for any non-empty text. When it holds, the prompt box is replaced
        ' by the template text plus two line breaks, so typing starts below it; otherwise the box
        ' is left as it is.
        If AITemplates.PromptText > String.Empty Then
            txPrompt.Value = AITemplates.PromptText & vbCrLf & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' cleans up my and all my controls and other objects, must be called before the control ist disposed
    ''' </summary>
    Public Sub Quit()
        AiTemplatesControl.Quit()
        Context = Nothing

        ' Quit disposes the control itself, so it must be the last call on it.
        MyBase.Dispose()
    End Sub

    Private Sub EnableButtons()
        bClear.Enabled = Not txPrompt.IsEmpty
    End Sub

    Public ReadOnly Property SelectedPrompt As String
        Get
            ' Text made only of line breaks yields an empty result. Otherwise leading whitespace
            ' and line breaks are removed, so "\r\n  Write" returns "Write" and text made only of
            ' spaces returns an empty string.
            If txPrompt.Value.Replace(vbCrLf, String.Empty) > String.Empty Then
                Return txPrompt.Value.TrimStart.TrimStart(vbCrLf.ToCharArray)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Private Sub AiTemplatesControl_AfterTemplateElementSelect(sender As Object, e As AITemplateElementEventArgs) Handles AiTemplatesControl.AfterTemplateElementSelect
        If IsChatBound AndAlso txPrompt.Value.Replace(vbCrLf, String.Empty).Trim = String.Empty AndAlso Context.SelectedAIProfile.GetPrompt > String.Empty Then
        End If
        ' The parent template's text becomes the line prefix. A trailing space keeps the element
        ' from touching it.
        Dim TemplateText = e.AITemplateElement.Parent.ParentAITemplate.GetPromptText
        If TemplateText > String.Empty Then
            TemplateText &= " "
        End If

        SetPromptTextFromTemplateElement(txPrompt, String.Empty, TemplateText, e)

    End Sub

    Public Shared Sub SetPromptTextFromTemplateElement(txPrompt As MultiLineControl, ProfilePrompt As String, TemplateText As String, e As AITemplateElementEventArgs)
        ' Normalizes a box that reports itself empty before text is merged into it.
        If txPrompt.IsEmpty Then
            txPrompt.Clear()
        End If
        ' Template text is passed through TrimStart("_"c, vbCr, vbLf, " "c), which strips leading
        ' underscores, line breaks and spaces so it can be matched against line starts.
        TemplateText = TemplateText.TrimStart("_"c, vbCr, vbLf, " "c)
        Dim ElementText = e.AITemplateElement.PromptText
        If ElementText.EndsWith(":") Then
            ElementText &= " "
        End If
        ElementText = ElementText.Replace(":" & vbCrLf, ": " & vbCrLf)

        'remove leading _ if any on start of propose line
        ElementText = ElementText.TrimStart("_"c, vbCr, vbLf)

        ' The first line that starts with the template text gets the element appended after a
        ' comma, unless that element is already listed. With prefix "Style: ", the line "Style:
        ' formal" and element "short", the line becomes "Style: formal, short"; with element
        ' "formal" it stays unchanged.
        For Each line In txPrompt.Lines
            ' An empty template text never matches, so each pick then adds a new line.
            If line > String.Empty AndAlso TemplateText > String.Empty AndAlso line.StartsWith(TemplateText) Then
                'line can be changed, else not
                If line.IndexOf(": " & ElementText & ",") < 0 AndAlso line.IndexOf(", " & ElementText & ",") < 0 AndAlso Not line.EndsWith(": " & ElementText) AndAlso Not line.EndsWith(", " & ElementText) Then
                    ' Replace changes every occurrence of that line text in the whole box, not
                    ' only this line.
                    txPrompt.Value = txPrompt.Value.Replace(line, line & ", " & ElementText)
                End If
                txPrompt.TextBox.SelectionStart = txPrompt.TextBox.TextLength + 1
                txPrompt.Focus()
                Exit Sub
            End If
        Next

        ' No matching line was found, so the element is added as a new line ending in a line
        ' break.
        Dim Prompt As String = TemplateText & ElementText & vbCrLf
        Dim pos = txPrompt.TextBox.SelectionStart
        Dim lineNr = txPrompt.TextBox.GetLineFromCharIndex(pos)
        Dim lineStart = txPrompt.TextBox.GetFirstCharIndexFromLine(lineNr)
        ' A caret at a line start inserts the new line there and moves the caret past it.
        ' Otherwise the line is appended at the end: with the value "A" and the caret at 1, the
        ' result is "A", a line break, then the new line.
        If pos = lineStart Then
            Dim Before = txPrompt.Value.Substring(0, txPrompt.TextBox.SelectionStart)
            Dim After = txPrompt.Value.Substring(txPrompt.TextBox.SelectionStart)
            txPrompt.Value = Before & Prompt & After
            txPrompt.TextBox.SelectionStart += Prompt.Length
        Else
            'not correct so it als appears at the end
            If Not txPrompt.Value.EndsWith(vbCrLf) Then
                txPrompt.Value += vbCrLf
            End If
            txPrompt.Value += Prompt
            txPrompt.TextBox.SelectionStart = txPrompt.TextBox.TextLength + 1
        End If
        txPrompt.Focus()
    End Sub

    Private Sub txPrompt_AfterValueChange(sender As Object, e As EventArgs) Handles txPrompt.AfterValueChange
        EnableButtons()
    End Sub

    Private Sub bExecute_Click(sender As Object, e As EventArgs) Handles bExecute.Click
        RaiseEvent AfterExecuteClick(Me, e)
    End Sub
    Public Event AfterExecuteClick(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Reloads the same template object after a profile change, which rewrites the prompt box
    ''' whenever its PromptText is non-empty.
    ''' </summary>
    Private Sub Context_AfterChangeAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterChangeAIProfile
        SetData(AITemplates)
        Refresh()
    End Sub

    Private Sub bClear_Click(sender As Object, e As EventArgs) Handles bClear.Click
        txPrompt.Clear()
        txPrompt.Focus()
    End Sub

    Private Sub bCopy_Click(sender As Object, e As EventArgs) Handles bCopy.Click
        ' Copies the selection, or the whole text if nothing is selected. Clipboard exceptions are
        ' swallowed.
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

    ''' <summary>
    ''' Set on the first focus and never reset within this class.
    ''' </summary>
    Friend HadFocus As Boolean
    Private Sub txPrompt_GotFocus(sender As Object, e As EventArgs) Handles txPrompt.GotFocus
        HadFocus = True
    End Sub

    Private Sub bOpen_Click(sender As Object, e As EventArgs) Handles bOpen.Click
        ' The file is looked up under the layout id plus ".FileChatAipt". When one is returned,
        ' its templates are added to the chat templates, and the success flag is ignored.
        Dim File As Data.File = cc.My.LayoutMaster.GetOpenFile(Context.LayoutId & ".FileChatAipt", String.Empty, Global.cc.NorlaRix.My.AIMaster.GetFileFilter(False), bOpen.Tooltip)
        If File IsNot Nothing Then
            If Context.ChatTemplates.AddTemplatesFrom(File) Then
            End If
        End If
    End Sub


    Private Sub bSaveAs_Click(sender As Object, e As EventArgs) Handles bSaveAs.Click
        ' Saves the chat templates, offering "ChatTemplate.aict" as the default name; the result
        ' is ignored.
        Dim File As Data.File = cc.My.LayoutMaster.GetFile(Context.LayoutId & ".FileChatAipt", "ChatTemplate.aict", Global.cc.NorlaRix.My.AIMaster.GetFileFilter(False), bSaveAs.Tooltip)
        If File IsNot Nothing Then
            If Context.ChatTemplates.SaveTemplatesAs(File) Then
            End If
        End If
    End Sub
End Class
End Namespace
