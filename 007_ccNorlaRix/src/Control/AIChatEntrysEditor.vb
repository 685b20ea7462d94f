Imports cc.NorlaRix.AI
Imports DevComponents.DotNetBar

Namespace Control
''' <summary>
''' The chat view: the model's name on top, the chat entries (each prompt and its answer), and at
''' the bottom the prompt box; Enter (not Shift+Enter) sends the prompt, with the whole chat as
''' history when it ends with " /h". bCompose (above the prompt box) asks for the prompt composer.
''' </summary>
Public Class AIChatEntrysEditor
    Inherits UserControl

    Private WithEvents Context As AITextControlContext
    Private AIChatEntrys As AIChatEntrys
    Friend ReadOnly lbModel As New LabelX With {.Dock = DockStyle.Top, .Height = 24, .PaddingLeft = 6}
    Friend WithEvents pEntrys As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
    Friend WithEvents txPrompt As New TextBox With {.Dock = DockStyle.Bottom, .Multiline = True, .Height = 43, .ScrollBars = ScrollBars.Vertical}
    Friend WithEvents bCompose As New DCButtonX With {.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom, .Size = New Size(120, 26)}
    Private IsBusy As Boolean

    Public Event AfterComposeClick(sender As Object, e As EventArgs)
    Public Event AfterChatEntryAdd(sender As Object, e As EventArgs)

    Public Sub New()
        Controls.Add(bCompose)
        Controls.Add(pEntrys)
        Controls.Add(txPrompt)
        Controls.Add(lbModel)
        bCompose.BringToFront()
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        bCompose.Text = AITextControlContext.Texts.Compose
        bCompose.Image = Global.cc.NorlaRix.My.Resources.Compose24is
        bCompose.Left = ClientSize.Width - bCompose.Width - 20
    End Sub

    Public Sub SetData(AIChatEntrys As AIChatEntrys)
        Me.AIChatEntrys = AIChatEntrys
        Dim Colors = AITextControlContext.Colors
        BackColor = If(CBool(Context.IsDarkMode), Colors.ChatRequestDark, Colors.ChatRequest)
        pEntrys.SuspendLayout()
        pEntrys.Controls.Clear()
        For Each E As AIChatEntry In AIChatEntrys
            AddEntryView(E.Prompt, True)
            AddEntryView(E.Response, False)
        Next
        pEntrys.ResumeLayout()
        ScrollToEnd()
    End Sub

    ''' <summary>
    ''' Shows the model that answers (and tells the context, which tells the profile selector).
    ''' </summary>
    Public Sub SetAIModel()
        Context.AIModelName = OpenAi.AIModelName
        lbModel.Text = "<b>" & [To].Language("KI Model", "Modello IA", "AI Model") & "</b> - " & OpenAi.AIModelName
    End Sub

    ''' <summary>
    ''' The prompt box grows with its lines, up to a third of the view.
    ''' </summary>
    Public Sub SizeTxPrompt()
        Dim Lines As Integer = Math.Max(txPrompt.GetLineFromCharIndex(txPrompt.TextLength) + 1, 2)
        txPrompt.Height = Math.Max(43, Math.Min(Lines * txPrompt.Font.Height + 10, ClientSize.Height \ 3))
    End Sub

    ''' <summary>
    ''' Sends the prompt box's text (with the chat before it when IsIncludeHistory); the answer
    ''' becomes a chat entry. A refused request shows its error in the chat and adds no entry.
    ''' </summary>
    Public Sub hPrompt(IsIncludeHistory As Boolean)
        Dim Prompt As String = txPrompt.Text.Trim
        If Prompt = String.Empty OrElse IsBusy Then Return
        IsBusy = True
        Dim Messages = AIChatEntrys.GetMessages(Prompt, IsIncludeHistory)
        Dim Request = OpenAi.NewRequest(Context, Messages)
        txPrompt.Clear()
        SizeTxPrompt()
        AddEntryView(Prompt, True)
        AITextControl.SendRequest(Me, Request, Messages,
            Sub(Answer As String, Ex As Exception)
                IsBusy = False
                If Ex IsNot Nothing Then
                    AddEntryView(Ex.Message, False).ForeColor = Color.OrangeRed
                Else
                    AIChatEntrys.Add(New AIChatEntry With {.Prompt = Prompt, .Response = Answer, .ModelName = OpenAi.AIModelName, .Time = Now})
                    AIChatEntrys.IsChanged = True
                    AddEntryView(Answer, False)
                    RaiseEvent AfterChatEntryAdd(Me, EventArgs.Empty)
                End If
                ScrollToEnd()
            End Sub)
    End Sub

    Private Function AddEntryView(Text As String, IsRequest As Boolean) As Label
        Dim Colors = AITextControlContext.Colors
        Dim Entry As New Label With {.AutoSize = True, .Text = Text, .Padding = New Padding(8), .Margin = New Padding(0, 0, 0, 1),
            .Image = If(IsRequest, Global.cc.NorlaRix.My.Resources.ChatRequest24is, Global.cc.NorlaRix.My.Resources.ChatResponse24isInv),
            .ImageAlign = ContentAlignment.TopLeft, .TextAlign = ContentAlignment.TopLeft,
            .MaximumSize = New Size(Math.Max(pEntrys.ClientSize.Width - 30, 100), 0), .MinimumSize = New Size(Math.Max(pEntrys.ClientSize.Width - 30, 100), 0)}
        If CBool(Context.IsDarkMode) Then
            Entry.BackColor = If(IsRequest, Colors.ChatRequestDark, Colors.ChatResponseDark)
            Entry.ForeColor = Colors.ChatRequestForeColorDark
        Else
            Entry.BackColor = If(IsRequest, Colors.ChatRequest, Colors.ChatResponse)
        End If
        pEntrys.Controls.Add(Entry)
        Return Entry
    End Function

    Private Sub ScrollToEnd()
        If pEntrys.Controls.Count > 0 Then pEntrys.ScrollControlIntoView(pEntrys.Controls(pEntrys.Controls.Count - 1))
    End Sub

    Private Sub pEntrys_Resize(sender As Object, e As EventArgs) Handles pEntrys.Resize
        Dim Width As Integer = Math.Max(pEntrys.ClientSize.Width - 30, 100)
        For Each Entry As System.Windows.Forms.Control In pEntrys.Controls
            Entry.MinimumSize = New Size(Width, 0)
            Entry.MaximumSize = New Size(Width, 0)
        Next
    End Sub

    Private Sub txPrompt_KeyDown(sender As Object, e As KeyEventArgs) Handles txPrompt.KeyDown
        If e.KeyCode = Keys.Enter AndAlso Not e.Shift Then
            e.SuppressKeyPress = True
            Dim IsIncludeHistory As Boolean = txPrompt.Text.TrimEnd.EndsWith(" /h")
            If IsIncludeHistory Then txPrompt.Text = txPrompt.Text.TrimEnd.Substring(0, txPrompt.Text.TrimEnd.Length - 3)
            hPrompt(IsIncludeHistory)
        End If
    End Sub

    Private Sub txPrompt_TextChanged(sender As Object, e As EventArgs) Handles txPrompt.TextChanged
        SizeTxPrompt()
    End Sub

    Private Sub bCompose_Click(sender As Object, e As EventArgs) Handles bCompose.Click
        bCompose.Checked = Not bCompose.Checked
        RaiseEvent AfterComposeClick(Me, e)
    End Sub

    Private Sub Context_AfterDarkmodeChange(sender As Object, e As EventArgs) Handles Context.AfterDarkmodeChange
        If AIChatEntrys IsNot Nothing Then SetData(AIChatEntrys)
    End Sub
End Class
End Namespace
