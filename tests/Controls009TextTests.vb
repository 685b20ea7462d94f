Imports cc.NorlaRix.Control.Text

''' <summary>The host's menu of the rich-text editor: it holds the states the editor shows and sends commands as its buttons do.</summary>
Public Class Host009RichTextMenu
    Implements IRichTextMenu
    Public Event BeforeCommand(sender As Object, e As RichTextMenuBeforeEventArgs) Implements IRichTextMenu.BeforeCommand
    Public Event AfterCommand(sender As Object, e As RichTextMenuEventArgs) Implements IRichTextMenu.AfterCommand
    Public Filled As Integer
    Public Sub Fill() Implements IRichTextMenu.Fill
        Filled += 1
    End Sub
    Public Sub Click(Command As CommandIds, Optional Data As Object = Nothing)
        Dim e As New RichTextMenuBeforeEventArgs(Command, Data)
        RaiseEvent BeforeCommand(Me, e)
        If Not e.Cancel Then RaiseEvent AfterCommand(Me, e)
    End Sub
    Public Property DefaultSettings As New RtfTextSettings Implements IRichTextMenu.DefaultSettings
    Public Property FontName As String Implements IRichTextMenu.FontName
    Public Property FontSize As Single Implements IRichTextMenu.FontSize
    Public Property SaveEnabled As Boolean Implements IRichTextMenu.SaveEnabled
    Public Property UndoEnabled As Boolean Implements IRichTextMenu.UndoEnabled
    Public Property RedoEnabled As Boolean Implements IRichTextMenu.RedoEnabled
    Public Property CutEnabled As Boolean Implements IRichTextMenu.CutEnabled
    Public Property CopyEnabled As Boolean Implements IRichTextMenu.CopyEnabled
    Public Property PasteEnabled As Boolean Implements IRichTextMenu.PasteEnabled
    Public Property DeleteEnabled As Boolean Implements IRichTextMenu.DeleteEnabled
    Public Property SelectAllEnabled As Boolean Implements IRichTextMenu.SelectAllEnabled
    Public Property FindEnabled As Boolean Implements IRichTextMenu.FindEnabled
    Public Property FindNextEnabled As Boolean Implements IRichTextMenu.FindNextEnabled
    Public Property ReplaceEnabled As Boolean Implements IRichTextMenu.ReplaceEnabled
    Public Property PreviewEnabled As Boolean Implements IRichTextMenu.PreviewEnabled
    Public Property PrintEnabled As Boolean Implements IRichTextMenu.PrintEnabled
    Public Property PageSetupEnabled As Boolean Implements IRichTextMenu.PageSetupEnabled
    Public Property TextColorEnabled As Boolean Implements IRichTextMenu.TextColorEnabled
    Public Property TextBackColorEnabled As Boolean Implements IRichTextMenu.TextBackColorEnabled
    Public Property FontSelectionEnabled As Boolean Implements IRichTextMenu.FontSelectionEnabled
    Public Property FontSizeEnabled As Boolean Implements IRichTextMenu.FontSizeEnabled
    Public Property BoldEnabled As Boolean Implements IRichTextMenu.BoldEnabled
    Public Property ItalicEnabled As Boolean Implements IRichTextMenu.ItalicEnabled
    Public Property UnderlineEnabled As Boolean Implements IRichTextMenu.UnderlineEnabled
    Public Property StrikethroughEnabled As Boolean Implements IRichTextMenu.StrikethroughEnabled
    Public Property BoldChecked As Boolean Implements IRichTextMenu.BoldChecked
    Public Property ItalicChecked As Boolean Implements IRichTextMenu.ItalicChecked
    Public Property UnderlineChecked As Boolean Implements IRichTextMenu.UnderlineChecked
    Public Property StrikethroughChecked As Boolean Implements IRichTextMenu.StrikethroughChecked
    Public Property AlignLeftEnabled As Boolean Implements IRichTextMenu.AlignLeftEnabled
    Public Property AlignRightEnabled As Boolean Implements IRichTextMenu.AlignRightEnabled
    Public Property AlignCenterEnabled As Boolean Implements IRichTextMenu.AlignCenterEnabled
    Public Property AlignJustifyEnabled As Boolean Implements IRichTextMenu.AlignJustifyEnabled
    Public Property AlignLeftChecked As Boolean Implements IRichTextMenu.AlignLeftChecked
    Public Property AlignRightChecked As Boolean Implements IRichTextMenu.AlignRightChecked
    Public Property AlignCenterChecked As Boolean Implements IRichTextMenu.AlignCenterChecked
    Public Property AlignJustifyChecked As Boolean Implements IRichTextMenu.AlignJustifyChecked
    Public Property BulletsEnabled As Boolean Implements IRichTextMenu.BulletsEnabled
    Public Property BulletsChecked As Boolean Implements IRichTextMenu.BulletsChecked
    Public Property BulletsNumEnabled As Boolean Implements IRichTextMenu.BulletsNumEnabled
    Public Property BulletsNumChecked As Boolean Implements IRichTextMenu.BulletsNumChecked
    Public Property BulletsIndInEnabled As Boolean Implements IRichTextMenu.BulletsIndInEnabled
    Public Property BulletsIndOutEnabled As Boolean Implements IRichTextMenu.BulletsIndOutEnabled
End Class

''' <summary>009: the rich-text editor RtfText driven by its menu, shown under Xvfb.</summary>
<Collection("Windows")>
Public Class Controls009TextTests

    Private Host As System.Windows.Forms.Form
    Private Editor As RtfText
    Private Menu As Host009RichTextMenu
    Private Box As ExtendedRichTextBox

    Private Sub Open(Optional Text As String = "")
        Licensed()
        Host = New System.Windows.Forms.Form With {.Size = New Drawing.Size(500, 400)}
        Editor = New RtfText With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Editor)
        Host.Show()
        Menu = New Host009RichTextMenu
        Menu.DefaultSettings.FontSize = 12
        Editor.Fill(Menu)
        Box = DirectCast(Editor.RichTextControl, ExtendedRichTextBox)
        Box.Text = Text
    End Sub

    Private Sub SelectText(Text As String)
        Box.Select(Box.Text.IndexOf(Text), Text.Length)
    End Sub

    <Fact>
    Sub MenuCommandsFormatTheSelection()
        Open()
        Assert.Equal(1, Menu.Filled)
        Assert.Equal(12, Box.Font.Size)
        Dim Changes As Integer
        AddHandler DirectCast(Editor, IRichTextEditor).AfterChange, Sub(s, e) Changes += 1
        Box.Text = "Dear friend, hello again"
        Assert.True(Editor.Changed)
        Assert.Equal(1, Changes)

        SelectText("friend")
        Menu.Click(CommandIds.CmdFontBold)
        Assert.True(Box.SelectionFont.Bold)
        Assert.True(Menu.BoldChecked)
        Assert.True(Menu.SaveEnabled)
        Menu.Click(CommandIds.CmdFontSize, 16)
        Assert.Equal(16, Box.SelectionFont.Size)
        Assert.True(Box.SelectionFont.Bold)
        Assert.Equal(16, Menu.DefaultSettings.FontSize)
        Menu.Click(CommandIds.CmdTextColor, Drawing.Color.Red)
        Assert.Equal(Drawing.Color.Red.ToArgb, Box.SelectionColor.ToArgb)
        Assert.Equal(Drawing.Color.Red, Menu.DefaultSettings.TextColor)
        Menu.Click(CommandIds.CmdParagraphAlignCenter)
        Assert.Equal(HorizontalAlignment.Center, Box.SelectionAlignment)
        Assert.True(Menu.AlignCenterChecked)

        Box.Select(0, 0)
        Menu.Click(CommandIds.CmdFind, "hello")
        Assert.Equal(Box.Text.IndexOf("hello"), Box.SelectionStart)
        Menu.Click(CommandIds.CmdReplace, "see you")
        Assert.Equal("Dear friend, see you again", Box.Text)
        Assert.Contains("\b", Editor.RichText)
    End Sub

    <Fact>
    Sub DocumentIsSavedAsRtfAndTextAndOpenedAgain()
        Open("Plain words")
        SelectText("words")
        Menu.Click(CommandIds.CmdFontItalic)
        Dim Folder = NewTempDir("rtf")
        Editor.FileName = Path.Combine(Folder, "letter.rtf")
        Menu.Click(CommandIds.CmdSave)
        Assert.False(Editor.Changed)
        Assert.StartsWith("{\rtf", File.ReadAllText(Path.Combine(Folder, "letter.rtf")))
        Editor.SaveToFile(Path.Combine(Folder, "letter.txt"))
        Assert.Equal("Plain words", File.ReadAllText(Path.Combine(Folder, "letter.txt")).TrimEnd)

        Box.Text = "changed"
        Dim Asked = AnswerDialogs(Sub() Menu.Click(CommandIds.CmdNew), DialogResult.No)
        Assert.Single(Asked)
        Assert.Equal("", Box.Text)

        Assert.True(Editor.OpenFromFile(Path.Combine(Folder, "letter.rtf")))
        Assert.Equal("Plain words", Box.Text.TrimEnd)
        SelectText("words")
        Assert.True(Box.SelectionFont.Italic)
        Assert.True(Editor.OpenFromFile(Path.Combine(Folder, "letter.txt")))
        Assert.Equal("Plain words", Box.Text.TrimEnd)
        Host.Close()
    End Sub

    <Fact>
    Sub FindBoxSendsFindAndReplaceToTheEditor()
        Open("one two one two")
        Menu.Click(CommandIds.CmdFind)
        Dim Find = Application.OpenForms.OfType(Of RichTextFind).Single
        Find.txFind.Text = "two"
        Find.bFind.PerformClick()
        Assert.Equal(4, Box.SelectionStart)
        Find.bFindNext.PerformClick()
        Assert.Equal(12, Box.SelectionStart)
        Find.txReplace.Text = "2"
        Find.bReplace.PerformClick()
        Assert.Equal("one two one 2", Box.Text)
        Find.Close()
        Assert.False(Find.IsDisposed)
        Host.Close()
    End Sub

    <Fact>
    Sub PrintCommandsOpenTheirDialogs()
        Open("To print")
        For Each Cmd In {CommandIds.CmdPreview, CommandIds.CmdPageSetup, CommandIds.CmdPrint}
            Assert.Single(AnswerDialogs(Sub() Menu.Click(Cmd), DialogResult.Cancel))
        Next
        Host.Close()
    End Sub

End Class
