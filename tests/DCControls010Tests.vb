Imports cc.NorlaRix.Control

''' <summary>010: the DotNetBar dialogs and fields, shown under Xvfb and worked through their controls.</summary>
<Collection("Windows")>
Public Class DCControls010Tests

    ''' <summary>The small button of a DotNetBar input control that shows Caption.</summary>
    Shared Function InputButton(Control As System.Windows.Forms.Control, Caption As String) As Button
        For Each C As System.Windows.Forms.Control In Control.Controls
            If TypeOf C Is Button AndAlso CStr(C.Tag) = Caption Then Return DirectCast(C, Button)
            Dim B = InputButton(C, Caption)
            If B IsNot Nothing Then Return B
        Next
        Return Nothing
    End Function

    ''' <summary>A user's click on one of the stand-in's item buttons, which take no focus (PerformClick skips them).</summary>
    Shared Sub ClickOn(Control As System.Windows.Forms.Control)
        GetType(System.Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Control, {EventArgs.Empty})
    End Sub

    <Fact>
    Sub NumberDialogGivesBackTheTypedNumber()
        Dim F As New InputNumberForm
        F.Fill("Quantity", "Number")
        F.SetData(1234D)
        Assert.Equal("1,234", F.txNumber.Text.Replace(".", ","))
        WorkDialogs(Of InputNumberForm)(Sub() Assert.Equal(DialogResult.OK, F.ShowDialog()),
                                        Sub(D)
                                            D.txNumber.TextBox.Text = "56"
                                            D.OK_Button.PerformClick()
                                        End Sub)
        Assert.Equal(56D, F.GetData())
        F.Dispose()
    End Sub

    <Fact>
    Sub DateDialogGivesBackTheDateAndKeepsItsFreeTextMode()
        Licensed()
        Dim Title = "Date" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim F As New InputDateForm
        F.Fill("Birthday", Title)
        F.SetData(New Date(2024, 3, 5))
        WorkDialogs(Of InputDateForm)(Sub() Assert.Equal(DialogResult.OK, F.ShowDialog()),
                                      Sub(D)
                                          D.txDate.TextBox.Text = New Date(2025, 7, 9).ToShortDateString
                                          D.txDate.IsSwitchable = True
                                          InputButton(D.txDate, "T").PerformClick()
                                          D.OK_Button.PerformClick()
                                      End Sub)
        Assert.Equal(New Date(2025, 7, 9), F.GetData().Date)
        Assert.False(F.txDate.IsInFreeEntryMode)
        Assert.False(cc.My.LayoutMaster.BooleanValue("DateMode." & Title))
        F.Dispose()
    End Sub

    ''' <summary>OK stays enabled for an empty or a valid date only.</summary>
    <Fact>
    Sub DateDialogAcceptsOnlyAnEmptyOrAValidDate()
        Dim F As New InputDateForm
        F.Fill()
        F.SetData(New Date(2024, 3, 5))
        F.Show()
        F.txDate.TextBox.Text = "99.99"
        Assert.False(F.OK_Button.Enabled)
        F.txDate.TextBox.Text = New Date(2024, 12, 24).ToShortDateString
        Assert.True(F.OK_Button.Enabled)
        F.txDate.TextBox.Text = ""
        Assert.True(F.OK_Button.Enabled)
        Assert.Equal(Date.MinValue, F.GetData())
        ' An hour and Enter in a long time field complete to hour, minutes and seconds.
        Dim Hour = (Now.Hour + 1) Mod 24
        F.txDate.Format = DevComponents.Editors.eDateTimePickerFormat.LongTime
        F.txDate.TextBox.Text = CStr(Hour)
        Dim OnKeyPress = GetType(System.Windows.Forms.Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        OnKeyPress.Invoke(F.txDate.TextBox, {New KeyPressEventArgs(ControlChars.Cr)})
        Assert.Equal(Hour.ToString("00") & ":00:00", F.txDate.TextBox.Text)
        ' A custom format that starts with the hour takes the time separator.
        F.txDate.Format = DevComponents.Editors.eDateTimePickerFormat.Custom
        F.txDate.CustomFormat = "HH:mm"
        F.txDate.TextBox.Text = "10"
        F.txDate.TextBox.SelectionStart = 2
        Dim Colon As New KeyPressEventArgs(":"c)
        OnKeyPress.Invoke(F.txDate.TextBox, {Colon})
        Assert.False(Colon.Handled)
        F.Close()
    End Sub

    <Fact>
    Sub ColourDialogGivesBackTheColour()
        Dim F As New InputColorForm
        F.Fill()
        F.SetData(Drawing.Color.Teal)
        AnswerDialogs(Sub() F.ShowDialog())
        Assert.Equal(Drawing.Color.Teal.ToArgb, F.GetData().ToArgb)
        F.Dispose()
    End Sub

    Shared Function AskPassword(Args As InputPasswordFormArgs, ParamArray Entries As String()) As Boolean
        Dim Result As Boolean
        WorkDialogs(Of InputPasswordForm)(Sub() Result = Args.AskForPassword(),
                                          Sub(D)
                                              D.txPassword.Value = Entries(0)
                                              If Entries.Length > 1 Then D.txPassword2.Value = Entries(1)
                                              If D.bOk.Enabled Then D.bOk.PerformClick() Else D.bCancel.PerformClick()
                                          End Sub)
        Return Result
    End Function

    <Fact>
    Sub PasswordPromptTakesTheExactPasswordOrAWildcardPrefix()
        Dim Args As New InputPasswordFormArgs
        Args.Passwords.Add("secret")
        Args.Passwords.Add("abc***/")
        Assert.True(AskPassword(Args, "secret"))
        Assert.Equal("secret", Args.ResultPassword)
        Assert.True(AskPassword(Args, "abcdef"))
    End Sub

    <Fact>
    Sub PasswordPromptAcceptsAnyOrARepeatedNewPassword()
        Dim Any As New InputPasswordFormArgs With {.IsAcceptAnyPW = True}
        Assert.True(AskPassword(Any, "whatever"))
        Dim Renew As New InputPasswordFormArgs With {.IsRenewPassword = True}
        Assert.False(AskPassword(Renew, "new1", "new2"))
        Assert.True(AskPassword(Renew, "new1", "new1"))
        Assert.Equal("new1", Renew.ResultPassword)
    End Sub

    ''' <summary>A wrong password waits and tells so; the dialog stays open for the next try.</summary>
    <Fact>
    Sub WrongPasswordWaitsAndKeepsTheDialogOpen()
        Dim Args As New InputPasswordFormArgs
        Args.Passwords.Add("secret")
        Dim Waited As TimeSpan, StillOpen As Boolean, Boxes As Integer
        Dim Result As Boolean
        WorkDialogs(Of System.Windows.Forms.Form)(Sub() Result = Args.AskForPassword(),
            Sub(D)
                Dim P = TryCast(D, InputPasswordForm)
                If P Is Nothing Then
                    Boxes += 1
                    D.DialogResult = DialogResult.OK
                    Exit Sub
                End If
                P.txPassword.Value = "wrong"
                Dim Start = Now
                P.bOk.PerformClick()
                Waited = Now - Start
                StillOpen = P.Visible
                P.txPassword.Value = "secret"
                P.bOk.PerformClick()
            End Sub)
        Assert.True(Result)
        Assert.True(StillOpen)
        Assert.Equal(1, Boxes)
        Assert.True(Waited.TotalSeconds >= 1, Waited.ToString)
    End Sub

    <Fact>
    Sub MultiLineDialogGivesBackTheEditedText()
        Dim F As New InputMultiLineForm
        Dim Args As New InputMultiLineFormArgs With {.Context = "Test", .FormText = "Notes", .Value = "one" & vbCrLf & "two"}
        F.SetData(Args)
        WorkDialogs(Of InputMultiLineForm)(Sub() Assert.Equal(DialogResult.OK, F.ShowDialog()),
                                           Sub(D)
                                               D.txMultiLine.TextBox.AppendText(vbCrLf & "three")
                                               Assert.True(D.OK_Button.Enabled)
                                               D.OK_Button.PerformClick()
                                           End Sub)
        F.GetData(Args)
        Assert.Equal("one" & vbCrLf & "two" & vbCrLf & "three", Args.Value)
        F.Dispose()
    End Sub

    ''' <summary>The drop-down button of an editable field edits its autocomplete list; Cancel keeps it.</summary>
    <Fact>
    Sub EditableFieldEditsItsAutocompleteList()
        Dim Field As New TextField With {.IsEditable = True, .Name = "City"}
        Field.AutoCompleteCustomSource = New AutoCompleteStringCollection
        Field.AutoCompleteCustomSource.Add("Rome")
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Field)
        Host.Show()
        WorkDialogs(Of InputMultiLineForm)(Sub() InputButton(Field, ChrW(&H25BE)).PerformClick(),
                                           Sub(D)
                                               D.txMultiLine.TextBox.Text = "Rome" & vbCrLf & vbCrLf & " Milan "
                                               D.OK_Button.PerformClick()
                                           End Sub)
        Assert.Equal({"Rome", "Milan"}, Field.AutoCompleteCustomSource.Cast(Of String).ToArray)
        Dim Values As New AutoCompleteStringCollection
        Values.Add("Turin")
        Dim Cancelled As cc.NorlaRix.Text.StringCollection = Nothing
        AnswerDialogs(Sub() Cancelled = New InputMultiLineForm().EditAutoCompleteValues(Values), DialogResult.Cancel)
        Assert.Null(Cancelled)
        Assert.Equal({"Turin"}, Values.Cast(Of String).ToArray)
        Host.Close()
    End Sub

    ''' <summary>The quality slider recompresses the image, which marks the dialog changed; OK gives it back.</summary>
    <Fact>
    Sub ImageDialogGivesBackTheSizedImage()
        Licensed()
        Dim F As New InputImageForm
        Dim Args As New InputImageFormArgs With {.Context = "Test", .IsEditable = True, .IsImageSizing = True}
        Args.ControlValue = New ImageControlValue With {.Image = New Drawing.Bitmap(200, 100)}
        F.SetData(Args)
        Dim EnabledBefore As Boolean, SizeText As String = Nothing, LengthText As String = Nothing
        WorkDialogs(Of InputImageForm)(Sub() Assert.Equal(DialogResult.OK, F.ShowDialog()),
                                       Sub(D)
                                           EnabledBefore = D.OK_Button.Enabled
                                           D.ImageControl.SizingEditor.SliderCompression.Value = New DevComponents.DotNetBar.RangeValue(0, 40)
                                           SizeText = D.ImageControl.SizingEditor.lbSize.Text
                                           LengthText = D.ImageControl.SizingEditor.lbKB.Text
                                           D.OK_Button.PerformClick()
                                       End Sub)
        Assert.False(EnabledBefore)
        Assert.Equal("200 x 100", SizeText)
        Assert.NotEmpty(LengthText)   ' the size of the JPEG written
        F.GetData(Args)
        Assert.Equal(New Drawing.Size(200, 100), Args.ControlValue.Image.Size)
        F.Dispose()
    End Sub

    ''' <summary>
    ''' With several images the dialog shows them as tiles, each with its size: a click on a tile
    ''' shows its image, and removing the image drops its tile.
    ''' </summary>
    <Fact>
    Sub ImageDialogShowsSeveralImagesAsTiles()
        Licensed()
        Dim Folder = NewTempDir("imagetiles")
        Dim Files As New cc.NorlaRix.Data.Files
        For Each Size In {New Drawing.Size(40, 30), New Drawing.Size(20, 10)}
            Dim Name = Path.Combine(Folder, Size.Width & ".png")
            Using B As New Drawing.Bitmap(Size.Width, Size.Height)
                B.Save(Name, Drawing.Imaging.ImageFormat.Png)
            End Using
            Files.Add(New cc.NorlaRix.Data.File(Name))
        Next
        Dim Args As New InputImageFormArgs With {.Context = "Test", .IsEditable = True, .IsMultiImage = True}
        Args.ControlValue = New ImageControlValue With {.Files = Files, .SelectedFile = Files(1)}
        Dim F As New InputImageForm
        F.SetData(Args)
        Dim Tiles As String() = Nothing, Shown As Drawing.Size, Clicked As Drawing.Size
        WorkDialogs(Of InputImageForm)(Sub() Assert.Equal(DialogResult.OK, F.ShowDialog()),
                                       Sub(D)
                                           Dim List = D.ImageControl.FileItemsList
                                           Tiles = List.FileItems.Select(Function(t) t.Text).ToArray
                                           Shown = D.ImageControl.ImageField.Image.Size
                                           ClickOn(List.Controls.OfType(Of Button).First)
                                           Clicked = D.ImageControl.ImageField.Image.Size
                                           D.ImageControl.ImageField.bRemove.PerformClick()
                                           D.OK_Button.PerformClick()
                                       End Sub)
        Assert.Equal({"40x30", "20x10"}, Tiles)
        Assert.Equal(New Drawing.Size(20, 10), Shown)
        Assert.Equal(New Drawing.Size(40, 30), Clicked)
        F.GetData(Args)
        Assert.Equal({"20.png"}, Args.ControlValue.Files.Select(Function(x) x.Name).ToArray)
        Assert.Null(Args.ControlValue.Image)
        F.Dispose()
    End Sub

    Class CountingWork
        Implements IProgressionWork
        Public Progression As New cc.NorlaRix.Execution.Progression
        Public BreakAt As Integer = -1
        Public Form As ProgressionForm
        Public Steps As Integer
        Public Sub Run(WorkArgs As Object) Implements IProgressionWork.Run
            For i = 1 To CInt(WorkArgs)
                If i = BreakAt Then Form.ProgressControl1.bBreak.PerformClick()
                If Not Progression.DoState(i, CInt(WorkArgs)) Then Exit For
                Steps = i
            Next
        End Sub
    End Class

    <Fact>
    Sub ProgressionDialogRunsTheWorkAndCanBeBroken()
        Dim Work As New CountingWork
        Dim F As New ProgressionForm
        F.Fill(New ProgressionFormArgs("Work", "Counting", Work, Work.Progression, True) With {.WorkArgs = 10})
        Assert.Equal(DialogResult.OK, F.ShowDialog())
        Assert.Equal(10, Work.Steps)

        Dim Broken As New CountingWork With {.BreakAt = 4}
        Broken.Form = New ProgressionForm
        Broken.Form.Fill(New ProgressionFormArgs("Work", "Counting", Broken, Broken.Progression, True) With {.WorkArgs = 10})
        Assert.Equal(DialogResult.Cancel, Broken.Form.ShowDialog())
        Assert.Equal(3, Broken.Steps)
    End Sub

    <Fact>
    Sub InfoButtonShowsItsTextInTheInfoForm()
        Dim Button As New InfoHolderControl
        Button.SetText("Name: the <full> name" & vbCr & "Age: in years")
        Dim Shown As String = Nothing
        WorkDialogs(Of InfoHolderForm)(Sub() Button.PerformClick(),
                                       Sub(D)
                                           Shown = D.txText.Text
                                           D.Close()
                                       End Sub)
        Assert.Contains("Name:", Shown)
        Assert.Contains("the [full] name", Shown)
        Assert.Contains("Age:", Shown)
    End Sub

    ''' <summary>The chosen file is a small program; the field's open button runs it.</summary>
    <Fact>
    Sub FileFieldChoosesAFileRemembersItsFolderAndFilterAndOpensIt()
        Licensed()
        Dim Folder = NewTempDir("filefield")
        Dim Marker = Path.Combine(Folder, "opened")
        File.WriteAllText(Path.Combine(Folder, "a.txt"), "#!/bin/sh" & vbLf & "touch '" & Marker & "'" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(Folder, "a.txt")).WaitForExit()
        Dim Field As New FileField With {.LayoutName = "Test010File" & Guid.NewGuid.ToString("N").Substring(0, 8), .IsAllowOpen = True}
        Field.Filter.Add("Text", "txt")
        Field.Filter.AddAllFilesItem()
        cc.My.LayoutMaster.IntegerValue(Field.LayoutName & ".FIndex") = 2
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Field)
        Host.Show()
        Field.SelectedFile = New cc.NorlaRix.Data.File(Path.Combine(Folder, "a.txt"))
        Dim Chosen As cc.NorlaRix.Data.File = Nothing
        AddHandler Field.AfterSelection, Sub(s, e) Chosen = e.File
        WorkDialogs(Of System.Windows.Forms.Form)(Sub() Field.SelectFile(), Sub(D) D.AcceptButton.PerformClick())
        Assert.Equal(Path.GetFullPath(Path.Combine(Folder, "a.txt")), Path.GetFullPath(Chosen.LongName))
        Assert.True(Field.IsChanged)
        Assert.True(Field.ButtonCustom.Enabled)
        Assert.Equal(Path.GetFullPath(Folder), Path.GetFullPath(cc.My.LayoutMaster.DirValue(Field.LayoutName).LongName))
        Assert.Equal(2, Field.Filter.FilterIndex)
        Assert.Equal(2, cc.My.LayoutMaster.IntegerValue(Field.LayoutName & ".FIndex"))
        InputButton(Field, "…").PerformClick()   ' the open button stands before the browse button
        Dim Waited = 0
        Do Until File.Exists(Marker) OrElse Waited > 5000
            Threading.Thread.Sleep(50)
            Waited += 50
        Loop
        Assert.True(File.Exists(Marker))
        Host.Close()
    End Sub

    <Fact>
    Sub DirectoryFieldChoosesAFolderAndRemembersIt()
        Licensed()
        Dim Folder = NewTempDir("dirfield")
        Dim Field As New DirectoryField With {.LayoutName = "Test010Dir" & Guid.NewGuid.ToString("N").Substring(0, 8), .DefaultDir = New cc.NorlaRix.Data.Dir(Folder)}
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Field)
        Host.Show()
        AnswerDialogs(Sub() Field.SelectDir())
        Assert.Equal(Path.GetFullPath(Folder), Path.GetFullPath(Field.SelectedDirName))
        Assert.True(Field.ButtonCustom.Enabled)
        Assert.Equal(Field.SelectedDirName, cc.My.LayoutMaster.TextValue(Field.LayoutName))
        Host.Close()
    End Sub

    ''' <summary>
    ''' The crumb bar starts at its folder with the subfolders loaded; a chosen folder loads its own
    ''' on the way, a handler can refuse one, and a click on a crumb goes back up.
    ''' </summary>
    <Fact>
    Sub CrumbBarWalksDownTheFoldersAndBackUp()
        Dim Root = NewDir("crumbs")
        Root("alpha\deep").Create()
        Root("beta").Create()
        Dim Bar As New FileDirSelector With {.Dock = DockStyle.Top}
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Bar)
        Host.Show()
        Bar.Fill()
        Bar.SetData(Root)
        Assert.True(Bar.SelectedDir = Root)
        Dim Names = Function(Item As DevComponents.DotNetBar.BaseItem) Item.SubItems.Cast(Of FileDirSelector.DirItem).Select(Function(i) i.Dir.Name).OrderBy(Function(n) n).ToArray
        Assert.Equal({"alpha", "beta"}, Names(Bar.SelectedItem))
        Dim Chosen As New List(Of String)
        AddHandler Bar.AfterSelectDir, Sub(s, e) Chosen.Add(e.Dir.Name)
        AddHandler Bar.BeforeSelectDir, Sub(s, e) e.Cancel = e.Dir.Name = "beta"
        Bar.SelectedDir = Root("alpha")
        Assert.Equal({"deep"}, Names(Bar.SelectedItem))
        Bar.SelectedDir = Root("alpha\deep")
        Bar.SelectedDir = Root("beta")
        Assert.True(Bar.SelectedDir = Root("alpha\deep"))
        Bar.Controls.OfType(Of Button).First(Function(b) b.Text = Root.Name).PerformClick()
        Assert.True(Bar.SelectedDir = Root)
        Assert.Equal({"alpha", "deep", Root.Name}, Chosen)
        Host.Close()
    End Sub

    <Fact>
    Sub DurationFieldReadsSecondsOrMinutes()
        Dim Field As New TimeSpanField With {.IsSeconds = True}
        Field.Text = "1" & Field.Separator & "30"
        Assert.Equal(New TimeSpan(0, 1, 30), Field.Value)
        Field.IsSeconds = False
        Assert.Equal(New TimeSpan(1, 30, 0), Field.Value)
        Field.Value = New TimeSpan(2, 5, 0)
        Assert.Equal(New TimeSpan(2, 5, 0), Field.Value)
    End Sub

    <Fact>
    Sub TaxCodeControlFlagsAnInvalidCodeAndAddsItsError()
        Dim C As New Special.CodiceFiscaleControl
        C.Value = "rssmra85t10a562x"
        Assert.Equal(Drawing.Color.Gold.ToArgb, C.TextBox.BackColor.ToArgb)
        Dim Parent As New Validation("Person")
        Dim Child = C.AddErrors(Parent)
        Assert.True(Child.HasError)
        Assert.Equal("Codice fiscale", Child.ControlText)
        C.Value = "rssmra85t10a562s"
        Assert.Equal("RSS MRA 85T10 A562 S", C.TextBox.Text)
        Assert.Equal("RSSMRA85T10A562S", C.Value)
        Assert.Null(C.AddErrors(New Validation("Person")))
    End Sub

    <Fact>
    Sub VatFieldFlagsAnInvalidNumber()
        Dim Field As New Special.PartitaIvaField
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Field)
        Host.Show()
        Field.Value = "01234567890"
        Assert.Equal(Drawing.Color.Gold.ToArgb, Field.BackColor.ToArgb)
        Field.Value = "01234567897"
        Assert.Equal(Drawing.SystemColors.Window.ToArgb, Field.BackColor.ToArgb)
        Dim Control As New Special.PartitaIvaControl
        Control.Value = "01234567890"
        Assert.True(Control.AddErrors(New Validation("Firm")).HasError)
        Host.Close()
    End Sub

    <Fact>
    Sub RibbonShowsTheMenuModelAndFollowsIt()
        Dim Tab As New Examples.ExampleRibbonTab("tabStart")
        Dim Group As New Bar.Ribbon.RibbonBar("barFile") With {.Text = "File"}
        Tab.RibbonBars.Add(Group)
        Dim Open As New Bar.Ribbon.RibbonBarItem("open") With {.Text = "Open"}
        Group.Items.Add(Open)
        Dim Ribbon As New DCRibbonControl With {.Dock = DockStyle.Top, .Height = 140}
        Ribbon.AddTabItem(Tab)
        Dim Shown = DirectCast(Tab.BoundItem, DevComponents.DotNetBar.RibbonTabItem)
        Assert.Contains(Shown, Ribbon.Items.Cast(Of Object))
        Dim Button = DirectCast(Open.BoundItem, DevComponents.DotNetBar.ButtonItem)
        Assert.Equal("Open", Button.Text)
        ' One click of the mouse is one Click and one ItemClick; a double click is two clicks and a DoubleClick
        Dim Seen As New List(Of String)
        AddHandler Button.Click, Sub(s, e) Seen.Add("Click")
        AddHandler Button.DoubleClick, Sub(s, e) Seen.Add("DoubleClick")
        AddHandler DirectCast(Group.BoundItem, DevComponents.DotNetBar.RibbonBar).ItemClick, Sub(s, e) Seen.Add("ItemClick")
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Ribbon)
        Host.Show()
        Dim View = DirectCast(Group.BoundItem, System.Windows.Forms.Control).Controls(0).Controls.OfType(Of System.Windows.Forms.Button).Single(Function(b) b.Text = "Open")
        MouseClick(View)
        Assert.Equal({"Click", "ItemClick"}, Seen)
        Seen.Clear()
        MouseClick(View, Clicks:=2)
        Assert.Equal({"Click", "ItemClick", "Click", "ItemClick", "DoubleClick"}, Seen)
        Open.Enabled = False
        Assert.False(Button.Enabled)
        Ribbon.RemoveTabItem(Tab)
        Assert.DoesNotContain(Shown, Ribbon.Items.Cast(Of Object))
        Host.Close()
    End Sub

    <Fact>
    Sub ContextMenuMirrorsTheBarAndClicksItsItems()
        Dim Bar As New DevComponents.DotNetBar.Bar
        Dim Copy As New DevComponents.DotNetBar.ButtonItem("copy", "Copy")
        Dim Paste As New DevComponents.DotNetBar.ButtonItem("paste", "Paste")
        Bar.Items.Add(Copy)
        Bar.Items.Add(Paste)
        Dim Clicked As New List(Of String)
        AddHandler Copy.Click, Sub(s, e) Clicked.Add("copy")
        Dim Box As New TextBox With {.Multiline = True, .Dock = DockStyle.Fill}
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Box)
        Dim Menu As New DCContextMenu(Box, Bar)
        Host.Show()
        ' A right-click on the field opens this menu (not Mono's own of the TextBox), at the pointer
        MouseClick(Box, 3, Where:=New Drawing.Point(20, 20))
        Assert.True(Menu.Expanded)
        Assert.Equal({"Copy", "Paste"}, Menu.SubItems.Cast(Of DevComponents.DotNetBar.BaseItem).Select(Function(i) i.Text).ToArray)
        Paste.Enabled = False
        Assert.False(Menu.GetItem(Paste).Enabled)
        ' A mouse click on its first entry
        MouseClick(Box, Where:=New Drawing.Point(80, 32))
        Assert.Equal({"copy"}, Clicked)
        Assert.False(Menu.Expanded)
        Assert.Equal(0, Menu.SubItems.Count)
        ' and again, on the menu the last one left behind
        MouseClick(Box, 3, Where:=New Drawing.Point(20, 20))
        Assert.True(Menu.Expanded)
        MouseClick(Box, Where:=New Drawing.Point(150, 150))
        Assert.False(Menu.Expanded)
        Host.Close()
    End Sub

    <Fact>
    Sub RichTextRibbonDrivesTheEditor()
        Dim Ribbon As New Text.RTFRibbon With {.DefaultSettings = New Text.RtfTextSettings With {.FontName = "Serif", .FontSize = 14}}
        Dim Editor As New Text.RtfText
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Editor)
        Host.Controls.Add(Ribbon)
        Host.Show()
        Editor.Menu = Ribbon
        Assert.Equal(14.0F, Ribbon.FontSize)
        Dim Commands As New List(Of Text.CommandIds)
        AddHandler Ribbon.AfterCommand, Sub(s, e) Commands.Add(e.Command)
        Editor.RichTextBox1.Text = "Hello"
        Editor.RichTextBox1.SelectAll()
        Ribbon.buttonFontBold.RaiseClick()
        Assert.Equal(Text.CommandIds.CmdFontBold, Commands.Single)
        Assert.True(Editor.RichTextBox1.SelectionFont.Bold)
        Host.Close()
    End Sub

    <Fact>
    Sub RichTextSettingsDialogSetsTheDefaultFont()
        Dim Settings As New Text.RtfTextSettings With {.DefaultFontName = "Serif", .DefaultFontSize = 10, .DefaultSettingType = Text.RtfTextSettings.DefaultSettingTypes.ByHand}
        Dim F As New Text.RtfEditorSettingsForm
        F.Fill(Settings)
        WorkDialogs(Of Text.RtfEditorSettingsForm)(Sub() Assert.Equal(DialogResult.OK, F.ShowDialog()),
                                                   Sub(D)
                                                       D.comboFontSize.ComboBoxEx.Text = "12,5"
                                                       D.comboFontSize.Text = "12,5"
                                                       D.rd3.Checked = True
                                                       D.bOk.PerformClick()
                                                   End Sub)
        F.GetData(Settings)
        Assert.Equal(12.5F, Settings.DefaultFontSize)
        Assert.Equal(Text.RtfTextSettings.DefaultSettingTypes.FixedRtfAlways, Settings.DefaultSettingType)
        F.Dispose()
    End Sub

    <Fact>
    Sub TabStripComesBackWithTheTabSelectedBefore()
        Licensed()
        Dim Name = "Test010Tabs" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim Changes As New List(Of String)
        Dim MakeStrip = Function()
                            Dim S As New TabStrip
                            S.Tabs.Add(New DevComponents.DotNetBar.SuperTabItem With {.Name = "tabA", .Text = "A"})
                            S.Tabs.Add(New DevComponents.DotNetBar.SuperTabItem With {.Name = "tabB", .Text = "B"})
                            S.SelectedTab = DirectCast(S.Tabs(0), DevComponents.DotNetBar.SuperTabItem)
                            Return S
                        End Function
        Dim First As TabStrip = MakeStrip()
        AddHandler First.AfterTabChange, Sub(s, e) Changes.Add(e.NewTabItem.Name)
        First.LayoutName = Name
        First.SelectedTab = DirectCast(First.Tabs("tabB"), DevComponents.DotNetBar.SuperTabItem)
        First.SaveLayout()
        Assert.Equal({"tabB"}, Changes)
        Dim Again As TabStrip = MakeStrip()
        Again.SetLayout(Name)
        Assert.Equal("tabB", Again.SelectedTab.Name)
    End Sub

    ''' <summary>The editor that a TabPanelItem puts on its tab when first chosen: tabs of its own.</summary>
    Class InnerTabs
        Implements IControl, IFillControl
        Public ReadOnly Strip As New TabStrip With {.Name = "tsInner"}
        Public Fills As Integer
        Public ReadOnly Property Control As System.Windows.Forms.Control Implements IControl.Control
            Get
                Return Strip
            End Get
        End Property
        Public Sub Fill() Implements IFillControl.Fill
            Fills += 1
            For Each Name In {"tabA", "tabB"}
                Strip.Tabs.Add(New DevComponents.DotNetBar.SuperTabItem With {.Name = Name, .Text = Name})
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A tab of a TabPanel is filled once, when first chosen (a handler may refuse the choice); its
    ''' layout brings back the tab chosen inside it.
    ''' </summary>
    <Fact>
    Sub TabPanelFillsATabWhenChosenAndKeepsItsInnerTab()
        Licensed()
        Dim Open = Function(Inner As InnerTabs)
                       Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(400, 300)}
                       Dim Panel As New TabPanel With {.Dock = DockStyle.Fill}
                       Host.Controls.Add(Panel)
                       Host.Show()
                       Panel.Add("TabStart", "Start", New TextBox)
                       Panel.Add("TabOrders", "Orders", Nothing).FillControl = Inner
                       Return Panel
                   End Function
        Dim Choose = Sub(Panel As TabPanel, Text As String) ClickOn(Panel.TabControl.TabStrip.Controls.OfType(Of Button).First(Function(b) b.Text = Text))
        Dim First As New InnerTabs
        Dim Panel1 = Open(First)
        Dim Orders = Panel1.TabPanelItems.Single(Function(i) i.IsName("Orders"))
        Dim Refuse As TabPanelItem.BeforeExpandChangeEventHandler = Sub(s, e) e.Cancel = True
        AddHandler Orders.BeforeExpandChange, Refuse
        Choose(Panel1, "Orders")
        Assert.Equal("TabStart", Panel1.SelectedTab.Name)
        Assert.Null(Orders.HostedControl)
        RemoveHandler Orders.BeforeExpandChange, Refuse
        Choose(Panel1, "Orders")
        Choose(Panel1, "Start")
        Choose(Panel1, "Orders")
        Assert.Same(First.Strip, Orders.HostedControl)
        Assert.Equal(1, First.Fills)
        Assert.True(Orders.IsExpanded)
        First.Strip.SelectedTab = DirectCast(First.Strip.Tabs("tabB"), DevComponents.DotNetBar.SuperTabItem)
        Dim Layout As New cc.NorlaRix.Data.Bag
        Orders.GetLayout(Layout)
        Panel1.FindForm.Close()

        Dim Again As New InnerTabs
        Dim Panel2 = Open(Again)
        Choose(Panel2, "Orders")
        Panel2.SelectedTab.SetLayout(Layout)
        Assert.Equal("tabB", Again.Strip.SelectedTab.Name)
        Panel2.FindForm.Close()
    End Sub

    <Fact>
    Sub FoldingPanelsAddExpandAndRemove()
        Licensed()
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(400, 500)}
        Dim Panel As New FoldingPanel With {.Dock = DockStyle.Fill, .IsOnlyOneExpanded = True}
        Host.Controls.Add(Panel)
        Host.Show()
        Dim One = Panel.FoldingPanelItems.AddPanel("One", New TextBox With {.Name = "txOne", .Height = 60})
        Dim Two = Panel.FoldingPanelItems.AddPanel("Two", New TextBox With {.Name = "txTwo", .Height = 60})
        One.Expand()
        Assert.True(One.ManagedControl.Visible)
        Assert.True(Two.Top > One.ManagedControl.Bottom)
        Two.Expand()
        Assert.False(One.IsExpanded)
        ' A change that a handler cancels leaves the item as it is shown; a later one goes ahead.
        Dim Refuse = True
        AddHandler One.BeforeExpandChange, Sub(s, e) e.Cancel = Refuse
        One.bExpand.Checked = True
        Assert.False(One.IsExpanded OrElse One.bExpand.Checked OrElse One.ManagedControl.Visible)
        Refuse = False
        One.Expand()
        Assert.True(One.ManagedControl.Visible)
        Assert.Same(Two, Panel.FoldingPanelItems("txTwo"))
        Assert.True(Panel.FoldingPanelItems.RemovePanel(One))
        Assert.Single(Panel.FoldingPanelItems)
        Assert.Equal(0, Two.Top)
        ' A list on another host also takes panels with an editor.
        Dim Items As New FoldingPanelItems(Panel.Context, New System.Windows.Forms.Panel)
        Assert.Same(Items.AddPanel("Three", New TextBox With {.Name = "txThree"}), Items("txThree"))
        ' New panels go below the one before and keep a preferred width; one without an editor
        ' can be expanded and moved; an item filled with its editor takes the panels' colour.
        Items.PreferedWidht = 150
        Dim Four = Items.AddPanel("Four", "Four")
        Dim Five = Items.AddPanel("Five", "Five")
        Assert.Equal(Four.GetBottom + Items.HostedControlDistance, Five.Top)
        Five.Expand()
        Five.Top += 5
        Assert.Equal(150, Five.Width)
        Panel.PanelBackColor = Drawing.Color.Khaki
        Dim Six As New FoldingPanelItem
        Six.Fill(Panel.Context, "Six", New TextBox)
        Assert.Equal(Drawing.Color.Khaki, Six.lbText.BackColor)
        Host.Close()
    End Sub

    ''' <summary>The tile picker opens a folder's tiles on a click and selects a tile without sub-items.</summary>
    <Fact>
    Sub TilePickerOpensABranchAndSelectsALeaf()
        Dim Root = NewDir("tiles")
        Root("alpha\\deep").Create()
        Root("Beta").Create()
        Dim Editor As New Metro.MetroTreeItemsEditor With {.IsMultiLevel = True, .Dock = DockStyle.Fill}
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(600, 400)}
        Host.Controls.Add(Editor)
        Host.Show()
        Editor.Fill()
        Editor.SetData(Root.TreeItem)
        Dim Tiles = Function() Editor.TreeItemsContainer.SubItems.OfType(Of Metro.MetroTreeItemsEditorItem).ToList
        Assert.Equal({"alpha", "Beta"}, Tiles().Select(Function(t) t.TreeItem.Text).OrderBy(Function(t) t).ToArray)
        Editor.DoItemClick(Tiles().First(Function(t) t.TreeItem.Text = "alpha"))
        Assert.Equal(1, Editor.SelectedLevel)
        Assert.Equal({"deep"}, Tiles().Select(Function(t) t.TreeItem.Text).ToArray)
        Assert.Equal("alpha", Editor.PathNavigator.Items.OfType(Of Metro.MetroStepItem).Last.TreeItem.Text)
        Threading.Thread.Sleep(550)
        Editor.DoItemClick(Tiles().Single)
        Assert.Equal("deep", Editor.SelectedItem.TreeItem.Text)
        Assert.Equal(1, Editor.SelectedLevel)
        Host.Close()
    End Sub

    <Fact>
    Sub GridEditorSelectsARowByNameAndReportsEditAndDelete()
        Dim Table As New DataTable
        Table.Columns.Add("Name")
        Table.Columns.Add("City")
        Table.Rows.Add("a", "Rome")
        Table.Rows.Add("b", "Milan")
        Dim Editor As New Metro.MetroGridEditor With {.Dock = DockStyle.Fill}
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Editor)
        Host.Show()
        Editor.Fill()
        Editor.SetData(Table)
        Editor.MetroGrid1.SelectedDataRow = Table.Rows(0)
        Assert.Equal(("Rome", "MetroGrid1"), (Editor.MetroGrid1.SelectedDataRow("City").ToString, Editor.MetroGrid1.Name))
        Editor.SelectedValue = "b"
        Assert.Equal("Milan", Editor.MetroGrid1.SelectedDataRow("City"))
        Dim Deleted As DataRow = Nothing, NewAsked As Boolean
        AddHandler Editor.AfterDeleteItem, Sub(s, e) Deleted = e.DataRow
        AddHandler Editor.BeforeNewItem, Sub(s, e) NewAsked = True
        Editor.DoDelete()
        Assert.Equal("b", Deleted("Name"))
        Editor.DoNew()
        Assert.True(NewAsked)
        ' A row without a name gives an empty name.
        Table.Rows.Add(DBNull.Value, "Turin")
        Editor.MetroGrid1.SelectedRowIndex = Table.Rows.Count - 1
        Dim Named As String = Nothing
        AddHandler Editor.AfterEditItem, Sub(s, e) Named = e.Name
        Editor.DoEdit()
        Assert.Equal(("", ""), (Editor.SelectedValue, Named))
        Host.Close()
    End Sub

    ''' <summary>Edit and Delete follow the row chosen with the mouse, whichever order the host fills and sets the grid in.</summary>
    <Theory, InlineData(True), InlineData(False)>
    Sub GridEditorEditsAndDeletesTheRowChosenWithTheMouse(FillFirst As Boolean)
        Dim Table As New DataTable
        Table.Columns.Add("Name")
        Table.Columns.Add("City")
        For Each Name In {"a", "b", "c"}
            Table.Rows.Add(Name, "Rome")
        Next
        Dim Editor As New Metro.MetroGridEditor With {.Dock = DockStyle.Fill, .IsEditable = True}
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Editor)
        If FillFirst Then
            Editor.Fill()
            Assert.False(Editor.bEdit.Enabled Or Editor.bDelete.Enabled)
            Editor.SetData(Table)
        Else
            Editor.SetData(Table)
            Editor.Fill()
        End If
        Host.Show()
        Dim Seen As New List(Of String)
        AddHandler Editor.BeforeEditItem, Sub(s, e) Seen.Add("BeforeEdit " & e.DataRow("Name").ToString)
        AddHandler Editor.AfterEditItem, Sub(s, e) Seen.Add("AfterEdit " & e.DataRow("Name").ToString)
        AddHandler Editor.BeforeDeleteItem, Sub(s, e) Seen.Add("BeforeDelete " & e.DataRow("Name").ToString)
        ' The host's part of Delete: it deletes the row that it is handed.
        AddHandler Editor.AfterDeleteItem, Sub(s, e)
                                               Seen.Add("AfterDelete " & e.DataRow("Name").ToString)
                                               e.DataRow.Delete()
                                           End Sub
        Dim Cell = Editor.MetroGrid1.GetCellDisplayRectangle(0, 1, False)
        MouseClick(Editor.MetroGrid1, Where:=New Drawing.Point(Cell.X + Cell.Width \ 2, Cell.Y + Cell.Height \ 2))
        Assert.True(Editor.bEdit.Enabled And Editor.bDelete.Enabled)
        ' The tool bar's buttons New, Edit, Delete and Close, as Fill leaves them
        Dim Buttons = Editor.Toobar.Controls.OfType(Of System.Windows.Forms.Button).Where(Function(b) b.Visible).OrderBy(Function(b) b.Left).ToArray
        MouseClick(Buttons(1))
        Assert.Empty(AnswerDialogs(Sub() MouseClick(Buttons(2))))
        Assert.Equal({"BeforeEdit b", "AfterEdit b", "BeforeDelete b", "AfterDelete b"}, Seen)
        Assert.Equal({"a", "c"}, Editor.MetroGrid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value.ToString))
        ' Delete then follows the row that is current, till none is left
        Do While Editor.MetroGrid1.Rows.Count > 0
            Dim Current = Editor.MetroGrid1.CurrentRow.Cells(0).Value.ToString
            MouseClick(Buttons(2))
            Assert.Equal("AfterDelete " & Current, Seen.Last)
        Loop
        Assert.False(Editor.bEdit.Enabled Or Editor.bDelete.Enabled)
        Host.Close()
    End Sub

    ''' <summary>The number pad opens on focus of its field, types into it and moves on with Enter.</summary>
    <Fact>
    Sub NumberPadTypesIntoItsFieldAndMovesOn()
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(500, 500)}
        Dim Field As New TextBox With {.Location = New Drawing.Point(10, 10)}
        Dim NextField As New TextBox With {.Location = New Drawing.Point(10, 400)}
        Host.Controls.Add(Field)
        Host.Controls.Add(NextField)
        Host.Show()
        NextField.Focus()
        Dim Args As New Metro.MetroKeyboardArgs(Field, Field, Metro.MetroKeyboardTypes.Numeric) With {.NextFocusControl = NextField, .Alignment = Metro.MetroKeyboardAlignments.Bottom}
        Field.Focus()
        Dim Pad = DirectCast(Args.Keyboard, Metro.MetroNumberKeyboard)
        Assert.True(Pad.Visible)
        Assert.Same(Host, Pad.Parent)
        Dim Key = Function(k As String) Pad.Controls(0).Controls.Cast(Of System.Windows.Forms.Control).First(Function(c) CStr(c.Tag) = k)
        DirectCast(Key("4"), Button).PerformClick()
        DirectCast(Key("2"), Button).PerformClick()
        Assert.Equal("42", Field.Text)
        Dim Entered As Boolean
        AddHandler Args.AfterEnterKey, Sub(s, e) Entered = True
        DirectCast(Key("{ENTER}"), Button).PerformClick()
        Assert.True(Entered)
        Assert.True(NextField.Focused)
        Host.Close()
    End Sub

    ''' <summary>A key pressed on the DotNetBar touch keyboard.</summary>
    Shared Sub PressKey(Keyboard As DevComponents.DotNetBar.Keyboard.KeyboardControl, Key As String)
        GetType(DevComponents.DotNetBar.Keyboard.KeyboardControl).GetMethod("PressKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Keyboard, {Key})
    End Sub

    ''' <summary>
    ''' The touch keyboard opens in the program's form (009's Form, which the keyboard looks for)
    ''' when its field gets the focus, types into the field and moves on with Enter.
    ''' </summary>
    <Fact>
    Sub TextKeyboardTypesIntoItsFieldAndMovesOn()
        Licensed()
        Dim Host As New cc.NorlaRix.Control.Form With {.Size = New Drawing.Size(900, 600)}
        Dim Field As New TextBox With {.Location = New Drawing.Point(10, 10)}
        Dim NextField As New TextBox With {.Location = New Drawing.Point(10, 40)}
        Host.Controls.Add(Field)
        Host.Controls.Add(NextField)
        Host.Show()
        NextField.Focus()
        Dim Args As New Metro.MetroKeyboardArgs(Field, Field, Metro.MetroKeyboardTypes.Text) With {.NextFocusControl = NextField, .Alignment = Metro.MetroKeyboardAlignments.Bottom}
        Field.Focus()
        Dim Keys = Host.Controls.OfType(Of DevComponents.DotNetBar.Keyboard.KeyboardControl).Single
        Assert.True(Keys.Visible)
        Assert.IsType(Of Metro.MetroTextKeyboard)(Args.Keyboard)
        For Each Key In {"h", "i"}
            PressKey(Keys, Key)
        Next
        Assert.Equal("hi", Field.Text)
        Dim Entered As Boolean
        AddHandler Args.AfterEnterKey, Sub(s, e) Entered = True
        PressKey(Keys, "{ENTER}")
        Assert.True(Entered)
        Assert.True(NextField.Focused)
        Host.Close()
    End Sub

    ''' <summary>A floating pad opens in its own window (MetroKeyboardForm), which Enter closes.</summary>
    <Fact>
    Sub FloatingPadOpensInItsOwnWindowAndClosesOnEnter()
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(500, 500)}
        Dim Field As New TextBox With {.Location = New Drawing.Point(10, 10)}
        Dim NextField As New TextBox With {.Location = New Drawing.Point(10, 40)}
        Host.Controls.Add(Field)
        Host.Controls.Add(NextField)
        Host.Show()
        NextField.Focus()
        Dim Args As New Metro.MetroKeyboardArgs(Field, Field, Metro.MetroKeyboardTypes.Numeric) With {.NextFocusControl = NextField, .Alignment = Metro.MetroKeyboardAlignments.Floating}
        Field.Focus()
        Application.DoEvents()
        Dim Window = Application.OpenForms.OfType(Of Metro.MetroKeyboardForm).Single
        Dim Pad = DirectCast(Args.Keyboard, Metro.MetroNumberKeyboard)
        Assert.Same(Window, Pad.Parent)
        Assert.True(Window.Visible)
        Dim Key = Function(k As String) DirectCast(Pad.Controls(0).Controls.Cast(Of System.Windows.Forms.Control).First(Function(c) CStr(c.Tag) = k), Button)
        Key("7").PerformClick()
        Assert.Equal("7", Field.Text)
        Key("{ENTER}").PerformClick()
        Assert.True(Window.IsDisposed)
        Assert.True(NextField.Focused)
        Host.Close()
    End Sub

    <Fact>
    Sub MetroFormComesBackWithItsBounds()
        Licensed()
        Dim Name = "Test010Metro" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim First As New Metro.MetroForm With {.FormBorderStyle = FormBorderStyle.Sizable}
        First.LayoutName = Name
        First.Show()
        First.Bounds = New Drawing.Rectangle(30, 40, 350, 260)
        First.Close()
        Assert.True(First.HasLayout(Name))
        Dim Again As New Metro.MetroForm With {.FormBorderStyle = FormBorderStyle.Sizable}
        Again.LayoutName = Name
        Again.Show()
        Assert.Equal(New Drawing.Rectangle(30, 40, 350, 260), Again.Bounds)
        Again.Close()
    End Sub

    <Fact>
    Sub ButtonTakesItsPredefinedImageAndStyle()
        Dim B As New DCButtonX With {.ImagePredefined = DCButtonX.PredefinedImages.Save24i, .StyleType = DCButtonX.StyleTypes.Microsoft}
        Assert.NotNull(B.Image)
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(B)
        Host.Show()
        B.Refresh()
        Assert.Equal(DevComponents.DotNetBar.eDotNetBarStyle.Office2007, B.Style)
        B.ImagePredefined = DCButtonX.PredefinedImages.NoImage
        Assert.Null(B.Image)
        Host.Close()
    End Sub

    <Fact>
    Sub SmallPiecesShowTheirTexts()
        Dim Gender As New GenderSelector
        Gender.Fill()
        Gender.IsIncludeOther = False
        Assert.False(Gender.bOther.Visible)
        Assert.Equal(cc.To.Language("Frau", "femmina", "woman"), Gender.bFemale.Text)

        Dim Title As New TitleField With {.Name = "tfTitle", .Text = "Title"}
        Dim Info As FieldInfoBeforeEventArgs = Nothing
        AddHandler Title.BeforeFieldInfo, Sub(s, e) Info = e
        Dim Host As New System.Windows.Forms.Form
        Host.Controls.Add(Title)
        Host.Show()
        Title.GetType.GetMethod("OnMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Title, {EventArgs.Empty})
        Assert.NotNull(Info)
        Assert.False(Title.IsEmpty)

        Dim Label As New LabelControl With {.Value = "Caption"}
        Assert.Equal("Caption", Label.Label.Text)

        Dim Events As New DCControlEvents
        Dim StyleSeen As DevComponents.DotNetBar.eStyle
        AddHandler Events.AfterRibbonStyleChange, Sub(s, e) StyleSeen = Global.My.DCControlMaster.mRibbonStyle
        Events.DoAfterRibbonStyleChange(New DCControlEvents.RibbonStyleEventArgs(DevComponents.DotNetBar.eStyle.Metro, Drawing.Color.Teal))
        Assert.Equal(DevComponents.DotNetBar.eStyle.Metro, StyleSeen)
        Dim Colors As New DCColors(New DevComponents.DotNetBar.Rendering.Office2007ColorTable)
        Dim NewTable As New DevComponents.DotNetBar.Rendering.Office2007ColorTable, TableSeen As Object = Nothing
        AddHandler Colors.AfterStyleChange, Sub(s, e) TableSeen = Colors.ColorTable
        Colors.DoAfterStyleChange(New ColorTableEventArgs(NewTable))
        Assert.Same(NewTable, TableSeen)
        Host.Close()
    End Sub

    <Fact>
    Sub ColourPickerSpeaksGerman()
        Licensed()
        Dim Before = cc.NorlaRix.Application.LanguageId
        cc.NorlaRix.Application.LanguageId = cc.World.LanguageIds.German
        Try
            Dim Picker As New ColorPickerDropDown
            Picker.Popup(New Drawing.Point(10, 10))
            Assert.Equal("Weitere Farben..", Picker.SubItems(1).Text)
            Picker.ClosePopup()
        Finally
            cc.NorlaRix.Application.LanguageId = Before
        End Try
    End Sub

End Class
