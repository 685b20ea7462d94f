Imports cc.NorlaRix.Control
Imports cc.NorlaRix.Control.Net


''' <summary>
''' 014: the word editors (on the TX Text Control stand-in) and the default mail texts, shown under
''' Xvfb and worked through their controls.
''' </summary>
<Collection("Windows")>
Public Class Word014Tests

    Shared Function NewName(Name As String) As String
        Return "Test014" & Name & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ''' <summary>The control named Name inside Parent.</summary>
    Shared Function Find(Of T As System.Windows.Forms.Control)(Parent As System.Windows.Forms.Control, Name As String) As T
        Return DirectCast(Parent.Controls.Find(Name, True).Single, T)
    End Function

    ''' <summary>A shown window holding a filled simple editor.</summary>
    Shared Function NewSimpleEditor() As SimpleWordEditor
        Licensed()
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(700, 400)}
        Dim Editor As New SimpleWordEditor With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Editor)
        Editor.Fill()
        Host.Show()
        Return Editor
    End Function

    <Fact>
    Sub WordEditorDialogSavesItsFileAndAsksBeforeClosingUnsaved()
        Licensed()
        Dim Folder = NewTempDir("word")
        Dim Rtf = Path.Combine(Folder, "letter.rtf")
        File.WriteAllText(Rtf, "{\rtf1\ansi Dear \b Anna\b0 ,\par thanks.}")
        Dim Form As New WordEditorForm
        Form.Context.Name = NewName("Letter")
        Form.Fill()
        Form.SetData(New cc.NorlaRix.Data.File(Rtf), TXTextControl.StreamType.RichTextFormat)
        Assert.Equal("Dear Anna," & vbLf & "thanks.", Form.TxtValue)
        Form.Show()
        Dim Text = Form.WordEditor.TextControl
        Text.Select(Text.TextLength, 0)
        Text.SelectedText = " Bye."
        Assert.True(Form.WordEditor.IsChanged)

        Find(Of Button)(Form, "bSave").PerformClick()
        Assert.False(Form.WordEditor.IsChanged)
        Assert.True(Form.Visible)
        Dim Saved = File.ReadAllText(Rtf)
        Assert.Contains("\b", Saved)
        Assert.Contains("thanks. Bye.", New RichTextBox With {.Rtf = Saved}.Text)

        Dim Txt = Path.Combine(Folder, "letter.txt")
        Assert.True(Form.GetData(New cc.NorlaRix.Data.File(Txt), TXTextControl.StreamType.PlainText))
        Assert.Equal("Dear Anna," & vbCrLf & "thanks. Bye.", File.ReadAllText(Txt))

        Text.SelectedText = "!"
        Assert.Single(AnswerDialogs(Sub() Form.Close(), DialogResult.Cancel))
        Assert.True(Form.Visible)
        Assert.Single(AnswerDialogs(Sub() Form.Close(), DialogResult.Yes))
        Assert.False(Form.Visible)
        Assert.Equal(DialogResult.OK, Form.DialogResult)
    End Sub

    <Fact>
    Sub WordEditorTakesValuesAndShowsARefusedFormat()
        Licensed()
        Dim Form As New WordEditorForm
        Form.Fill()
        Form.RtfValue = "{\rtf1\ansi One \i two\i0\par}"
        Assert.Equal("One two", Form.TxtValue)
        Assert.False(Form.WordEditor.IsChanged)
        Dim Data As New cc.NorlaRix.Text.WordData("line", cc.NorlaRix.Text.WordDataFormats.Txt)
        Form.SetData(Data)
        Dim Back As New cc.NorlaRix.Text.WordData
        Form.GetData(Back)
        Assert.Equal(cc.NorlaRix.Text.WordDataFormats.Rtf, Back.Format)
        Assert.Equal("line", New RichTextBox With {.Rtf = Back.Value}.Text.TrimEnd)

        Assert.Throws(Of NotSupportedException)(Sub() Form.WordValue = "PK")
        Dim Docx = Path.Combine(NewTempDir("word"), "a.docx")
        File.WriteAllBytes(Docx, {80, 75, 3, 4})
        Dim DocxFile As New cc.NorlaRix.Data.File(Docx)
        Assert.Single(AnswerDialogs(Sub() Form.SetData(DocxFile, Form.Context.Formats.GetStreamType(DocxFile))))
        Assert.Equal("line", Form.TxtValue)
        Form.Quit()
    End Sub

    <Fact>
    Sub WordEditorRemembersTheRulerAndStatusBarChoices()
        Licensed()
        Dim Name = NewName("Ruler")
        Dim First As New WordEditorForm
        First.Context.Name = Name
        First.Fill()
        First.Show()
        Assert.True(First.WordEditor.StatusBar.Visible)
        Find(Of CheckBox)(First.WordEditor.tabView, "TXITEM_StatusBar").Checked = False
        Find(Of CheckBox)(First.WordEditor.tabView, "TXITEM_VerticalRuler").Checked = True
        Assert.False(First.WordEditor.StatusBar.Visible)
        Assert.True(First.WordEditor.RulerBarV.Visible)
        First.Quit()

        Dim Second As New WordEditorForm
        Second.Context.Name = Name
        Second.Fill()
        Second.Show()
        Assert.False(Second.WordEditor.StatusBar.Visible)
        Assert.False(Find(Of CheckBox)(Second.WordEditor.tabView, "TXITEM_StatusBar").Checked)
        Assert.True(Second.WordEditor.RulerBarV.Visible)
        Assert.True(Second.WordEditor.RulerBarH.Visible)
        Second.Quit()
    End Sub

    <Fact>
    Sub SimpleEditorDialogGivesBackTheEditedValue()
        Licensed()
        Dim Form As New SimpleWordEditorForm
        Form.Fill()
        Form.TxtValue = "Hello"
        WorkDialogs(Of SimpleWordEditorForm)(
            Sub() Assert.Equal(DialogResult.OK, Form.ShowDialog()),
            Sub(D)
                D.SimpleWordEditor.TextControl.Select(5, 0)
                D.SimpleWordEditor.TextControl.SelectedText = " world"
                Find(Of Button)(D, "bSave").PerformClick()
            End Sub)
        Assert.Equal("Hello world", Form.TxtValue)
        Form.Quit()
    End Sub

    <Fact>
    Sub SimpleFieldReportsChangesUntilSavedAndClears()
        Licensed()
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(700, 400)}
        Dim Field As New SimpleWordControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Field)
        Field.Fill()
        Host.Show()
        Dim Changes As New List(Of Boolean)
        AddHandler Field.AfterChange, Sub(s, e) Changes.Add(e.IsChanged)
        Dim Editor = Field.SimpleWordEditor
        Editor.TxtValue = "abc"
        Assert.False(Field.IsChanged)
        Editor.TextControl.SelectedText = "x"
        Assert.True(Field.IsChanged)
        Field.SetSaved()
        Assert.False(Field.IsChanged)
        Editor.Toolbar.bClear.PerformClick()
        Assert.True(Editor.IsEmpty)
        Assert.True(Field.IsChanged)
        Assert.Equal({False, True, False, True}, Changes.Where(Function(c, i) i = 0 OrElse c <> Changes(i - 1)))
        Field.Quit()
        Host.Close()
    End Sub

    <Fact>
    Sub ToolbarOpensTheBigEditorAndTakesTheTextBack()
        Dim Editor = NewSimpleEditor()
        Editor.RtfValue = "{\rtf1\ansi Short \b note\b0}"
        WorkDialogs(Of WordEditorForm)(
            Sub() Editor.Toolbar.bWordEditor.PerformClick(),
            Sub(D)
                Assert.Equal("Short note", D.TxtValue)
                D.WordEditor.TextControl.Select(D.WordEditor.TextControl.TextLength, 0)
                D.WordEditor.TextControl.SelectedText = ", longer"
                D.DialogResult = DialogResult.OK
            End Sub)
        Assert.Equal("Short note, longer", Editor.TxtValue)
        Assert.Contains("\b", Editor.RtfValue)
        Editor.FindForm.Close()
    End Sub

    <Fact>
    Sub ToolbarCopiesAndPastesPlainText()
        Dim Editor = NewSimpleEditor()
        Editor.RtfValue = "{\rtf1\ansi Alpha \b Beta\b0}"
        Editor.TextControl.Select(0, 5)
        Editor.Toolbar.bCopyPlain.PerformClick()
        Assert.Equal("Alpha", Clipboard.GetText)
        Editor.TextControl.Select(0, 0)
        Editor.Toolbar.bCopyPlain.PerformClick()
        Assert.Equal("Alpha Beta", Clipboard.GetText)
        Clipboard.SetText("Gamma ")
        Editor.Toolbar.bPastePlain.PerformClick()
        Assert.Equal("Gamma Alpha Beta", Editor.TxtValue)
        Editor.FindForm.Close()
    End Sub

    <Fact>
    Sub ToolbarCopiesALanguageOfTheTranslationLines()
        Dim Editor = NewSimpleEditor()
        Dim Button = Editor.Toolbar.bCopyLanguage
        Editor.TxtValue = "Deutsch: Haus" & vbLf & "Italiano: Casa" & vbLf & "English: House"
        Assert.True(Button.Enabled)
        Assert.Equal(3, Button.SubItems.Count)
        DirectCast(Button.SubItems(1), DevComponents.DotNetBar.ButtonItem).RaiseClick()
        Assert.Equal("Casa", Clipboard.GetText)
        Editor.TxtValue = "no languages here"
        Assert.False(Button.Enabled)
        Editor.FindForm.Close()
    End Sub

    ''' <summary>The host's part: a list whose changes are written down as they are saved.</summary>
    Class LoggedMailDefaultTexts
        Inherits cc.NorlaRix.Net.MailDefaultTexts
        Public ReadOnly Log As New List(Of String)
        Public Overrides Function ToSetting(DefaultText As cc.NorlaRix.Net.MailDefaultText) As Boolean
            Log.Add("save " & DefaultText.Text)
            Return True
        End Function
        Public Overrides Function DeleteFromSetting(DefaultText As cc.NorlaRix.Net.MailDefaultText) As Boolean
            Log.Add("delete " & DefaultText.Text)
            Return True
        End Function
    End Class

    <Fact>
    Sub DefaultMailTextsAreAddedEditedAndDeletedInTheList()
        Licensed()
        Dim Texts As New LoggedMailDefaultTexts
        Texts.Add("reminder", "Reminder")
        Dim Form As New MailDefaultTextsForm
        Form.Fill()
        Form.SetData(Texts)
        Form.Show()
        Dim Tree = Form.MailDefaultTextsEditor
        Dim Names = Function() Tree.RootNode.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray
        Assert.Equal({"Reminder"}, Names())
        Dim English = cc.World.LanguageIds.English, German = cc.World.LanguageIds.German

        WorkDialogs(Of MailTextForm)(
            Sub() Tree.ToolBar.Items("bNew").RaiseClick(),
            Sub(D)
                Find(Of TextControl)(D, "txSubjectEnglish").TextBox.Text = "Hello"
                Find(Of SimpleWordEditor)(D, "BodyEnglish").TextControl.SelectedText = "Welcome aboard"
                Assert.False(D.bOk.Enabled)
                D.MailDefaultTextEditor1.txText.TextBox.Text = "Welcome"
                Assert.True(D.bOk.Enabled)
                D.bOk.PerformClick()
            End Sub)
        Dim Added = Texts.Single(Function(t) t.Text = "Welcome")
        Assert.Equal("Hello", Added.MailTexts(English).Subject)
        Assert.Equal("Welcome aboard", Added.MailTexts(English).Body)
        Assert.Equal({"Reminder", "Welcome"}, Names())

        Tree.SelectedNode = Tree.RootNode.Nodes(1)
        WorkDialogs(Of MailTextForm)(
            Sub() Tree.ToolBar.Items("bEdit").RaiseClick(),
            Sub(D)
                Assert.Equal("Hello", Find(Of TextControl)(D, "txSubjectEnglish").Value)
                Find(Of TextControl)(D, "txSubjectGerman").TextBox.Text = "Hallo"
                D.MailDefaultTextEditor1.txText.TextBox.Text = "Welcome!"
                D.bOk.PerformClick()
            End Sub)
        Assert.Equal("Hallo", Added.MailTexts(German).Subject)
        Assert.Equal({"Reminder", "Welcome!"}, Names())

        Tree.SelectedNode = Tree.RootNode.Nodes(1)
        Assert.Single(AnswerDialogs(Sub() Tree.ToolBar.Items("bDelete").RaiseClick(), DialogResult.Yes))
        Assert.Equal({"Reminder"}, Texts.Select(Function(t) t.Text))
        Assert.Equal({"Reminder"}, Names())
        Assert.Equal({"save Welcome", "save Welcome!", "delete Welcome!"}, Texts.Log)
        Form.Close()
    End Sub

End Class
