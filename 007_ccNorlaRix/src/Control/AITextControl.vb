Imports cc.NorlaRix.AI

Namespace Control
''' <summary>
''' The AI text assistant: its panels (profile, chat, compose, improve, translate) as tabs above
''' the text (AITextEditor) that compose, improve and translate send to the chat server and replace
''' with the answer, each answer kept as a version in the profile's history. Fill loads the
''' profiles and the chat, Quit saves them; the host sets the text (Value) and the document
''' (DocumentId) whose history is shown.
''' </summary>
Public Class AITextControl
    Inherits UserControl

    Public ReadOnly Context As AITextControlContext
    Friend ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}
    Friend WithEvents ProfileSelector As New AIProfileSelector With {.Dock = DockStyle.Fill}
    Friend WithEvents ChatEditor As New AIChatEditor With {.Dock = DockStyle.Fill}
    Friend WithEvents ComposeEditor As New AIComposeEditor With {.Dock = DockStyle.Fill}
    Friend WithEvents ProposeEditor As New AIProposeEditor With {.Dock = DockStyle.Fill}
    Friend WithEvents TranslateEditor As New AITranslateEditor With {.Dock = DockStyle.Fill}
    Friend ReadOnly TextEditor As New AITextEditor With {.Dock = DockStyle.Fill}
    Private ReadOnly Split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}

    Public Sub New()
        Context = New AITextControlContext(Me)
        Split.Panel1.Controls.Add(Tabs)
        Split.Panel2.Controls.Add(TextEditor)
        Controls.Add(Split)
        Size = New Size(1260, 900)
    End Sub

    Public Sub Fill()
        Context.AITextProject.Load(Global.cc.NorlaRix.My.AIMaster.Dirs.ProfilesFile)
        Context.SelectedAIProfile.LoadHistory()
        With AITextControlContext.Texts
            AddTab(.Profile, ProfileSelector)
            AddTab(.Question, ChatEditor)
            AddTab(.Compose, ComposeEditor)
            AddTab(.Propose, ProposeEditor)
            AddTab(.Translate, TranslateEditor)
        End With
        ProfileSelector.Fill(Context)
        ChatEditor.Fill(Context)
        ComposeEditor.Fill(Context)
        ProposeEditor.Fill(Context)
        TranslateEditor.Fill(Context)
        TextEditor.Fill(Context)
        Split.SplitterDistance = Split.Height * 3 \ 5
    End Sub

    Private Sub AddTab(Text As String, Panel As System.Windows.Forms.Control)
        Dim Page As New TabPage(Text)
        Page.Controls.Add(Panel)
        Tabs.TabPages.Add(Page)
    End Sub

    Public Property Value As String
        Get
            Return TextEditor.Value
        End Get
        Set(value As String)
            TextEditor.Value = value
        End Set
    End Property

    ''' <summary>
    ''' The document whose history is shown (the history of the former one is saved).
    ''' </summary>
    Public Property DocumentId As String
        Get
            Return Context.DocumentId
        End Get
        Set(value As String)
            Context.DocumentId = value
            TextEditor.ShowHistory()
        End Set
    End Property

    ''' <summary>
    ''' Saves the settings, the history, the chat and the profiles and closes the panels.
    ''' </summary>
    Public Sub Quit()
        ChatEditor.Quit()
        ComposeEditor.Quit()
        ProposeEditor.Quit()
        TranslateEditor.Quit()
        ProfileSelector.Quit()
        Context.AITextProject.Save()
        Context.Quit()
        TextEditor.Quit()
    End Sub

    ''' <summary>
    ''' Sends Messages with Request on a worker thread while a busy indicator turns in the middle of
    ''' Host; Done gets the answer or the error on Host's thread.
    ''' </summary>
    Friend Shared Sub SendRequest(Host As System.Windows.Forms.Control, Request As AIRequest, Messages As List(Of Object), Done As Action(Of String, Exception))
        Dim Progress As New DCCircularProgress With {.Size = New Size(48, 48)}
        Progress.Location = New Point((Host.ClientSize.Width - Progress.Width) \ 2, (Host.ClientSize.Height - Progress.Height) \ 2)
        Host.Controls.Add(Progress)
        Progress.BringToFront()
        ' the answer comes back through Host's handle, also when Host isn't shown yet
        If Not Host.IsHandleCreated Then Host.Handle.ToString()
        System.Threading.Tasks.Task.Run(Function() OpenAi.Send(Request, Messages)).ContinueWith(
            Sub(T) Host.BeginInvoke(Sub()
                                        Progress.Cancel()
                                        Host.Controls.Remove(Progress)
                                        Progress.Dispose()
                                        If T.IsFaulted Then Done(Nothing, T.Exception.GetBaseException()) Else Done(T.Result, Nothing)
                                    End Sub))
    End Sub

    ''' <summary>
    ''' Sends Prompt; the answer replaces the text and becomes a version made by Creation.
    ''' </summary>
    Private Sub Execute(Creation As String, Prompt As String)
        Dim Messages As New List(Of Object) From {OpenAi.Message("user", Prompt)}
        SendRequest(TextEditor, OpenAi.NewRequest(Context, Messages), Messages,
            Sub(Answer As String, Ex As Exception)
                If Ex IsNot Nothing Then
                    [Do].Msg(Creation, Ex)
                    Return
                End If
                TextEditor.Value = Answer
                Context.GetNewHistoryEntry(Creation, Prompt, TextEditor)
                Context.SaveHistory()
                TextEditor.ShowHistory()
                Context.AIModelName = OpenAi.AIModelName
            End Sub)
    End Sub

    Private Sub ComposeEditor_AfterExecuteClick(sender As Object, e As EventArgs) Handles ComposeEditor.AfterExecuteClick
        Execute(AITextControlContext.Texts.Compose, ComposeEditor.SelectedPrompt)
    End Sub

    Private Sub ProposeEditor_AfterExecuteClick(sender As Object, e As EventArgs) Handles ProposeEditor.AfterExecuteClick
        Execute(AITextControlContext.Texts.Propose, ProposeEditor.SelectedPrompt & vbCrLf & vbCrLf & Value)
    End Sub

    Private Sub TranslateEditor_AfterExecuteClick(sender As Object, e As EventArgs) Handles TranslateEditor.AfterExecuteClick
        Execute(AITextControlContext.Texts.Translate, "Translate the following text into " & TranslateEditor.SelectedLanguage & ":" & vbCrLf & vbCrLf & Value)
    End Sub

    Private Sub ProfileSelector_AfterExecuteClick(sender As Object, e As EventArgs) Handles ProfileSelector.AfterExecuteClick
        Context.ChangeProfile(ProfileSelector.SelectedAIProfile)
    End Sub

    Private Sub ProfileSelector_AfterSetingsClick(sender As Object, e As EventArgs) Handles ProfileSelector.AfterSetingsClick
        Dim Editor As New AISettingsEditor
        Editor.Fill(Context)
        Editor.ShowDialog(Me)
        Editor.Dispose()
    End Sub
End Class
End Namespace
