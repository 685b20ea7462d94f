Imports cc.NorlaRix.AI
Imports cc.NorlaRix.Control

''' <summary>
''' 007: the AI text assistant in a window under Xvfb (AITextControl with its panels), sending to the
''' chat completions stand-in (stubs/ChatServer, started by check.sh) that answers
''' "Echo (N messages): last prompt". Each test keeps its profiles, chat and history in a folder of
''' its own.
''' </summary>
<Collection("Windows")>
Public Class AI007Tests

    Const ChatServer As String = "http://127.0.0.1:8089/v1"

    ''' <summary>A window with a filled AITextControl; the licence check's message is answered.</summary>
    Shared Function Open(Folder As String, Optional Key As String = "test-key") As AITextControl
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixTests"
        Global.cc.NorlaRix.My.AIMaster.Dirs.BaseDir = New cc.NorlaRix.Data.Dir(Folder)
        Dim Host As New Form With {.Size = New Drawing.Size(1280, 940), .Text = "AI007"}
        Dim AI As New AITextControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(AI)
        OpenAi.BaseUrl = ChatServer
        OpenAi.ApiKey(AI.Context) = Key
        AnswerDialogs(Sub() AI.Fill())
        Host.Show()
        Application.DoEvents()
        Return AI
    End Function

    Shared Sub Close(AI As AITextControl)
        Dim Host = AI.FindForm
        AI.Quit()
        Host.Close()
        Host.Dispose()
    End Sub

    ''' <summary>Pumps the window's messages until Done holds (at most 20 seconds).</summary>
    Shared Sub WaitFor(Done As Func(Of Boolean))
        Dim Until = Now.AddSeconds(20)
        Do Until Done() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(Done(), "timed out")
    End Sub

    ''' <summary>Raises a protected On... handler of a control, as a click or a mouse action does.</summary>
    Shared Sub Raise(Control As System.Windows.Forms.Control, Handler As String, e As EventArgs)
        GetType(System.Windows.Forms.Control).GetMethod(Handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Control, {e})
    End Sub

    ''' <summary>The Index-th button of a panel of templates or profiles.</summary>
    Shared Function Item(Panel As DevComponents.DotNetBar.ItemPanel, Index As Integer) As DevComponents.DotNetBar.ButtonItem
        Return DirectCast(Panel.Items(Index), DevComponents.DotNetBar.ButtonItem)
    End Function

    Shared Function Texts(Panel As DevComponents.DotNetBar.ItemPanel) As IEnumerable(Of String)
        Return Panel.Items.Cast(Of DevComponents.DotNetBar.BaseItem).Select(Function(B) B.Text)
    End Function

    ''' <summary>Fills the template dialog that Click opens with Text and the element lines, and saves.</summary>
    Shared Sub MakeTemplate(Click As Action, Text As String, Elements As String)
        WorkDialogs(Of AITemplateForm)(Click,
            Sub(D)
                D.AITemplateEditor1.txText.TextBox.Text = Text
                D.AITemplateEditor1.txElements.TextBox.Text = Elements
                D.bSave.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Sub ChatSendsPromptsWithHistoryAndKeepsTheChat()
        Dim Folder = NewTempDir("ai007-chat")
        Dim AI = Open(Folder)
        AI.Tabs.SelectedIndex = 1
        Dim Chat = AI.ChatEditor.AIChatEntrysEditor
        Chat.txPrompt.Text = "Hello"
        Chat.hPrompt(False)
        WaitFor(Function() AI.Context.ChatEntrys.Count = 1)
        Assert.Equal("Echo (1 messages): Hello", AI.Context.ChatEntrys(0).Response)
        ' the prompt composer; " /h" at its end sends the chat before the prompt
        Chat.bCompose.PerformClick()
        Dim Composer = AI.ChatEditor.AIProposeEditor
        Assert.True(Composer.Visible)
        Composer.txPrompt.Value = "Again /h"
        Composer.bExecute.PerformClick()
        WaitFor(Function() AI.Context.ChatEntrys.Count = 2)
        Assert.Equal("Echo (3 messages): Again", AI.Context.ChatEntrys(1).Response)
        Assert.False(Composer.Visible)
        Assert.Equal({"Hello", "Echo (1 messages): Hello", "Again", "Echo (3 messages): Again"}, Chat.pEntrys.Controls.Cast(Of System.Windows.Forms.Control).Select(Function(C) C.Text))
        Close(AI)
        Assert.True(File.Exists(Path.Combine(Folder, "History", "AIChat.Xml")))
        Dim Again = Open(Folder)
        Assert.Equal({"Hello", "Again"}, Again.Context.ChatEntrys.Select(Function(E) E.Prompt))
        Assert.Equal(4, Again.ChatEditor.AIChatEntrysEditor.pEntrys.Controls.Count)
        Close(Again)
    End Sub

    <Fact>
    Sub ChatShowsARefusedRequestAndAddsNoEntry()
        Dim AI = Open(NewTempDir("ai007-nokey"), Key:="")
        Dim Chat = AI.ChatEditor.AIChatEntrysEditor
        Chat.txPrompt.Text = "Hello"
        Chat.hPrompt(False)
        WaitFor(Function() Chat.pEntrys.Controls.Count = 2)
        Dim Shown = Chat.pEntrys.Controls(1)
        Assert.StartsWith("401 ", Shown.Text)
        Assert.Equal(Drawing.Color.OrangeRed, Shown.ForeColor)
        Assert.Empty(AI.Context.ChatEntrys)
        Close(AI)
    End Sub

    <Fact>
    Sub ComposeBuildsThePromptFromTemplatesAndSendsIt()
        Dim AI = Open(NewTempDir("ai007-compose"))
        AI.Tabs.SelectedIndex = 2
        Dim Compose = AI.ComposeEditor
        Dim Panel = Compose.AiTemplatesControl.AiTemplateElementsEditor
        MakeTemplate(Sub() Item(Panel, 0).RaiseClick(), "Tone > Write in a tone:", "friendly" & vbCrLf & "Formal > formal and polite")
        Assert.Equal({"Tone", "friendly", "Formal"}, Texts(Panel))
        Item(Panel, 1).RaiseClick()
        Item(Panel, 2).RaiseClick()
        Assert.Contains("Write in a tone: friendly, formal and polite" & vbCrLf, Compose.SelectedPrompt)
        Compose.bExecute.PerformClick()
        WaitFor(Function() AI.Value <> "")
        Assert.Equal("Echo (1 messages): " & Compose.SelectedPrompt, AI.Value)
        Assert.Equal(AITextControlContext.Texts.Compose, AI.Context.HistoryEntrys.Single.Creation)
        Close(AI)
    End Sub

    <Fact>
    Sub ImproveSendsTheTextWithTheTemplatesPromptAndKeepsTemplateSets()
        Dim Folder = NewTempDir("ai007-improve")
        Dim AI = Open(Folder)
        AI.Value = "The text to improve."
        AI.Tabs.SelectedIndex = 3
        Dim Panel = AI.ProposeEditor.AiTemplatesControl.AiTemplateElementsEditor
        MakeTemplate(Sub() Item(Panel, 0).RaiseClick(), "Style > Make it:", "shorter")
        Item(Panel, 1).RaiseClick()
        Assert.Equal("Make it: shorter" & vbCrLf, AI.ProposeEditor.SelectedPrompt)
        AI.ProposeEditor.bExecute.PerformClick()
        WaitFor(Function() AI.Value.StartsWith("Echo"))
        Assert.Equal("Echo (1 messages): Make it: shorter" & vbCrLf & vbCrLf & vbCrLf & "The text to improve.", AI.Value)
        ' the chat's template set, saved as a *.aict file and opened by another user
        Dim ChatPanel = AI.ChatEditor.AIProposeEditor.AiTemplatesControl.AiTemplateElementsEditor
        MakeTemplate(Sub() Item(ChatPanel, 0).RaiseClick(), "Ask > Explain:", "why")
        Dim Aict As New cc.NorlaRix.Data.File(Path.Combine(Folder, "Set.aict"))
        Assert.True(AI.Context.ChatTemplates.SaveTemplatesAs(Aict))
        Close(AI)
        Dim Other = Open(NewTempDir("ai007-improve2"))
        Dim OtherPanel = Other.ChatEditor.AIProposeEditor.AiTemplatesControl.AiTemplateElementsEditor
        Assert.True(Other.Context.ChatTemplates.AddTemplatesFrom(Aict))
        Assert.Equal({"Ask", "why"}, Texts(OtherPanel))
        Close(Other)
    End Sub

    <Fact>
    Sub TranslateSendsTheTextIntoTheChosenLanguage()
        Dim Folder = NewTempDir("ai007-translate")
        Dim AI = Open(Folder)
        AI.Value = "Guten Tag"
        AI.Tabs.SelectedIndex = 4
        Dim Panel = AI.TranslateEditor.AiTemplateElementsEditor
        MakeTemplate(Sub() Item(Panel, 0).RaiseClick(), "Languages", "English" & vbCrLf & "Italian")
        Item(Panel, 2).RaiseClick()
        Assert.Equal("Italian", AI.TranslateEditor.SelectedLanguage)
        AI.TranslateEditor.bExecute.PerformClick()
        WaitFor(Function() AI.Value.StartsWith("Echo"))
        Assert.Equal("Echo (1 messages): Translate the following text into Italian:" & vbCrLf & vbCrLf & "Guten Tag", AI.Value)
        Close(AI)
        Dim Again = Open(Folder)
        Assert.Equal("Italian", Again.TranslateEditor.SelectedLanguage)
        Close(Again)
    End Sub

    <Fact>
    Sub ProfilesAreAddedChosenMovedEditedDeletedSavedAndOpened()
        Dim Folder = NewTempDir("ai007-profiles")
        Dim AI = Open(Folder)
        Dim Panel = AI.ProfileSelector.AIProfilesControl.AiProfileElementsEditor
        Dim Profiles = AI.Context.AIProfiles
        For Each Name In {"Lawyer", "Doctor"}
            WorkDialogs(Of AIProfileForm)(Sub() Item(Panel, Profiles.Count - 1).RaiseClick(),
                Sub(D)
                    D.AIProfileEditor1.txText.TextBox.Text = Name
                    D.AIProfileEditor1.txPrompt.TextBox.Text = "Write as a " & Name.ToLower
                    D.bSave.PerformClick()
                End Sub)
        Next
        Assert.Equal({"Lawyer", "Doctor", ""}, Profiles.Select(Function(P) P.Text))
        Item(Panel, 1).RaiseClick()
        Assert.Equal("Doctor", AI.Context.SelectedAIProfile.Text)
        Assert.True(Item(Panel, 1).Checked)
        ' the selected profile's dialog: move it up, then change its prompt, then delete it
        WorkDialogs(Of AIProfileForm)(Sub() AI.ProfileSelector.bExecute.PerformClick(),
                                                         Sub(D)
                                                             D.bUp.PerformClick()
                                                             D.bSave.PerformClick()
                                                         End Sub)
        Assert.Equal({"Doctor", "Lawyer", ""}, Profiles.Select(Function(P) P.Text))
        WorkDialogs(Of AIProfileForm)(Sub() AI.ProfileSelector.bExecute.PerformClick(),
                                                         Sub(D)
                                                             D.AIProfileEditor1.txPrompt.TextBox.Text = "Write as a surgeon"
                                                             D.bSave.PerformClick()
                                                         End Sub)
        Assert.Equal("Write as a surgeon", Profiles(0).Prompt)
        WorkDialogs(Of AIProfileForm)(Sub() AI.ProfileSelector.bExecute.PerformClick(),
                                                         Sub(D) AnswerDialogs(Sub() D.bDelete.PerformClick(), DialogResult.Yes))
        Assert.Equal({"Lawyer", ""}, Profiles.Select(Function(P) P.Text))
        Assert.Equal("Lawyer", AI.Context.SelectedAIProfile.Text)
        Dim Aipt As New cc.NorlaRix.Data.File(Path.Combine(Folder, "Lawyer.aipt"))
        Assert.True(Profiles.SaveProfileAs(Aipt))
        Assert.True(Profiles.AddProfileFrom(Aipt))
        Assert.Equal({"Lawyer", "Lawyer", ""}, Profiles.Select(Function(P) P.Text))
        Assert.NotEqual(Profiles(0).Name, Profiles(1).Name)
        Assert.Equal(3, Panel.Items.Count)
        Close(AI)
        Dim Again = Open(Folder)
        Assert.Equal({"Lawyer", "Lawyer", ""}, Again.Context.AIProfiles.Select(Function(P) P.Text))
        Close(Again)
    End Sub

    <Fact>
    Sub PromptTemplatesAreEditedAddedMovedAndDeleted()
        Dim AI = Open(NewTempDir("ai007-templates"))
        AI.Tabs.SelectedIndex = 2
        Dim Panel = AI.ComposeEditor.AiTemplatesControl.AiTemplateElementsEditor
        Dim Templates = AI.Context.ComposeTemplates
        MakeTemplate(Sub() Item(Panel, 0).RaiseClick(), "A > Prompt A:", "a1")
        ' from A's dialog a second template, whose second element goes on over two lines
        WorkDialogs(Of AITemplateForm)(Sub() Item(Panel, 0).RaiseClick(),
            Sub(D)
                If D.AITemplateEditor1.txText.Value = "" Then
                    D.AITemplateEditor1.txText.TextBox.Text = "B > Prompt B:"
                    D.AITemplateEditor1.txElements.TextBox.Text = "b1" & vbCrLf & "b2_" & vbCrLf & "continued"
                    D.bSave.PerformClick()
                Else
                    D.bAdd.PerformClick()
                    D.Close()
                End If
            End Sub)
        Assert.Equal({"A", "B"}, Templates.Select(Function(T) T.LabelText))
        Assert.Equal("b2" & vbCrLf & "continued", Templates(1).Elements(1).PromptText)
        Assert.Equal({"A", "a1", "B", "b1", "b2" & vbCrLf & "continued"}, Texts(Panel))
        WorkDialogs(Of AITemplateForm)(Sub() Item(Panel, 2).RaiseClick(),
                                                          Sub(D)
                                                              D.bUp.PerformClick()
                                                              D.bSave.PerformClick()
                                                          End Sub)
        Assert.Equal({"B", "A"}, Templates.Select(Function(T) T.LabelText))
        WorkDialogs(Of AITemplateForm)(Sub() Item(Panel, 3).RaiseClick(),
                                                          Sub(D) AnswerDialogs(Sub() D.bDelete.PerformClick(), DialogResult.Yes))
        Assert.Equal({"B"}, Templates.Select(Function(T) T.LabelText))
        Assert.Equal(3, Panel.Items.Count)
        Close(AI)
    End Sub

    <Fact>
    Sub HistoryListsVersionsPerProfileAndDocumentAndDeletesThem()
        Dim AI = Open(NewTempDir("ai007-history"))
        Dim Editor = AI.TextEditor
        Dim Tree = Editor.HistoryEditor
        AI.DocumentId = "Letter1"
        AI.Value = "First draft"
        Editor.bSaveVersion.PerformClick()
        AI.Value = "Second draft"
        Editor.bSaveVersion.PerformClick()
        Assert.Equal(2, Tree.RootNode.Nodes.Count)
        Tree.SelectedNode = Tree.RootNode.Nodes(0)
        Assert.Equal("First draft", AI.Value)
        AI.DocumentId = "Letter2"
        Assert.Equal(0, Tree.RootNode.Nodes.Count)
        AI.DocumentId = "Letter1"
        Assert.Equal(2, Tree.RootNode.Nodes.Count)
        ' another profile has a history of its own
        Dim Other As New AIProfile(AI.Context.AIProfiles) With {.Text = "Other"}
        AI.Context.AIProfiles.Insert(0, Other)
        Dim First = AI.Context.SelectedAIProfile
        AI.Context.ChangeProfile(Other)
        Assert.Equal(0, Tree.RootNode.Nodes.Count)
        AI.Context.ChangeProfile(First)
        Assert.Equal(2, Tree.RootNode.Nodes.Count)
        ' a click on a version's delete icon
        Application.DoEvents()
        Dim Node = Tree.RootNode.Nodes(1)
        Dim Point As New Drawing.Point(Node.Bounds.Left - 4, Node.Bounds.Top + Node.Bounds.Height \ 2)
        Raise(Tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Point.X, Point.Y, 0))
        Raise(Tree, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, Point.X, Point.Y, 0))
        Assert.Equal(1, Tree.RootNode.Nodes.Count)
        Assert.Equal({"First draft"}, AI.Context.HistoryEntrys.Select(Function(E) E.Text))
        AI.DocumentId = "Letter2"
        AI.DocumentId = "Letter1"
        Assert.Equal(1, Tree.RootNode.Nodes.Count)
        Close(AI)
    End Sub

    <Fact>
    Sub SettingsKeepTemperatureAndDarkMode()
        Dim Folder = NewTempDir("ai007-settings")
        For Each Setting In {(Text:="0", Value:=0D, Dark:=True), (Text:="0.8", Value:=0.8D, Dark:=False)}
            Dim AI = Open(Folder)
            WorkDialogs(Of AISettingsEditor)(Sub() Raise(AI.ProfileSelector.lbSettings, "OnClick", EventArgs.Empty),
                Sub(D)
                    D.txTemperature.TextBox.Text = Setting.Text
                    D.cbDarkMode.Checked = Setting.Dark
                    D.bSave.PerformClick()
                End Sub)
            Close(AI)
            Dim Again = Open(Folder)
            Assert.Equal(Setting.Value, Again.Context.AISettings.Temperature)
            Assert.Equal(Setting.Dark, CBool(Again.Context.AISettings.IsDarkMode))
            Close(Again)
        Next
    End Sub

    <Fact>
    Sub ModelNameBusyIndicatorAndRefusedLicenseAreShown()
        Dim AI = Open(NewTempDir("ai007-status"))
        Dim Selector = AI.ProfileSelector
        Assert.Contains("GPT-3.5-turbo-0613", Selector.lbAIModel.Text)
        Assert.Equal(Drawing.Color.OrangeRed, Selector.lbLicense.ForeColor)
        Assert.Contains(AI.Context.AILicense.Base.GetLicenseText(), Selector.lbLicense.Text)
        Assert.False(AI.Context.AILicense.IsBaseLicEnabled)
        Dim Chat = AI.ChatEditor.AIChatEntrysEditor
        Chat.txPrompt.Text = "Busy?"
        Chat.hPrompt(False)
        Assert.Single(Chat.Controls.OfType(Of DCCircularProgress))
        WaitFor(Function() AI.Context.ChatEntrys.Count = 1)
        Assert.Empty(Chat.Controls.OfType(Of DCCircularProgress))
        Assert.Contains("gpt-3.5-turbo-0613", Chat.lbModel.Text)
        Close(AI)
    End Sub

    <Fact>
    Sub LicenseCheckIsRefusedByTheLicenseServerAndShownSo()
        Dim AI = Open(NewTempDir("ai007-license"))
        Raise(AI.ProfileSelector.lbLicense, "OnClick", EventArgs.Empty)
        Dim Editor = AI.ProfileSelector.AILicenseEditor
        Editor.bCheck.PerformClick()
        Assert.Contains(cc.To.Language("Der Lizenzserver hat die Aktivierung abgelehnt", "Il server delle licenze ha rifiutato l'attivazione", "The license server refused the activation"), Editor.lbText.Text)
        Assert.Contains(AI.Context.AILicense.BaseCode, Editor.lbText.Text)
        Assert.False(AI.Context.AILicense.IsBaseEnabled)
        Close(AI)
    End Sub

    <Fact>
    Sub RequestBodyHoldsModelTemperatureAndMessages()
        Dim Request As New AIRequest("key", "Hi") With {.Temperature = 0.7}
        Dim Messages As New List(Of Object) From {OpenAi.Message("user", "Hi")}
        Assert.Equal("{""model"":""gpt-3.5-turbo-0613"",""messages"":[{""role"":""user"",""content"":""Hi""}],""temperature"":0.7}", OpenAi.GetRequestBody(Request, Messages))
    End Sub

    <Fact>
    Sub TemplateGrammarSplitsLabelAndPromptAndJoinsLines()
        Dim E As New AITemplateElement(Nothing, "n", "Sum > Summarize the text")
        Assert.Equal("Sum", E.LabelText)
        Assert.Equal("Summarize the text", E.PromptText)
        Dim Plain As New AITemplateElement(Nothing, "n", "Short")
        Assert.Equal("Short", Plain.LabelText)
        Assert.Equal("Short", Plain.PromptText)
        Dim Joined As New AITemplateElement(Nothing, "n", "Tone > Write_" & vbCrLf & "politely")
        Assert.Equal("Write" & vbCrLf & "politely", Joined.PromptText)
        Assert.Equal({"a", "b_" & vbCrLf & "c"}, AITemplateEditor.GetElementTexts("a" & vbCrLf & "b_" & vbCrLf & "c" & vbCrLf & vbCrLf))
    End Sub

End Class
