Imports cc.NorlaRix.Control

''' <summary>009: the base form, the folder and file fields and the property dialog, shown under Xvfb.</summary>
<Collection("Windows")>
Public Class Controls009FormTests

    Shared Function NewLayoutName(Name As String) As String
        Return "Test009" & Name & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    <Fact>
    Sub FormComesBackWithTheBoundsItClosedWith()
        Licensed()
        Dim Name = NewLayoutName("Form")
        Dim First As New cc.NorlaRix.Control.Form With {.FormBorderStyle = FormBorderStyle.Sizable, .LayoutName = Name}
        First.Show()
        First.Bounds = New Drawing.Rectangle(40, 50, 320, 210)
        First.Close()
        Assert.True(First(Name))

        Dim Again As New cc.NorlaRix.Control.Form With {.FormBorderStyle = FormBorderStyle.Sizable, .LayoutName = Name}
        Again.Show()
        Assert.Equal(New Drawing.Rectangle(40, 50, 320, 210), Again.Bounds)
        Assert.Equal(FormWindowState.Normal, Again.WindowState)
        Again.Close()
        ' A place left of and above the screens comes back at their edge.
        Assert.Equal(Drawing.Point.Empty, cc.NorlaRix.Control.My.ControlMaster.Screens.GetFormLocationOf(New Drawing.Rectangle(-40, -50, 320, 210)))
    End Sub

    ''' <summary>Focus passes over a hidden control to its parent each time; hidden controls add no content height.</summary>
    <Fact>
    Sub FocusPassesOverAHiddenControlAndItsHeightIsLeftOut()
        Using F As New System.Windows.Forms.Form
            Dim Box As New Panel With {.Height = 100}
            Dim Hidden As New TextBox With {.Name = "Hidden", .Top = 150, .Visible = False}
            Box.Controls.AddRange({Hidden, New Label With {.Name = "Shown", .Top = 10, .Height = 20}})
            F.Controls.Add(Box)
            F.Show()
            Assert.Same(Box, cc.NorlaRix.Control.My.ControlMaster.SetNextFocusField(Hidden))
            Assert.Same(Box, cc.NorlaRix.Control.My.ControlMaster.SetNextFocusField(Hidden))
            Assert.Equal(30, cc.NorlaRix.Control.My.ControlMaster.GetHeightOfContent(Box))
        End Using
    End Sub

    ''' <summary>A form without a layout name of its own saves nothing; a BeforeClose handler can keep it open.</summary>
    <Fact>
    Sub FormSavesOnlyANamedLayoutAndCanBeKeptOpen()
        Licensed()
        Dim Unnamed As New cc.NorlaRix.Control.Form With {.Name = NewLayoutName("Unnamed")}
        Unnamed.Show()
        Unnamed.Close()
        Assert.False(Unnamed(Unnamed.LayoutName))

        Dim Kept As New cc.NorlaRix.Control.Form
        AddHandler Kept.BeforeClose, Sub(s, e) e.Cancel = True
        Kept.Show()
        Kept.Close()
        Assert.False(Kept.IsDisposed)
        Assert.True(Kept.Visible)
        Kept.DoNotClose = False
        Kept.Dispose()
    End Sub

    <Fact>
    Sub AskForSaveAsksYesNoCancel()
        Licensed()
        Dim F As New cc.NorlaRix.Control.Form
        Dim Cancel As Boolean
        Dim Boxes = AnswerDialogs(Sub() Assert.True(F.AskForSave(Cancel, "letter.rtf")), DialogResult.Yes)
        Assert.Single(Boxes)
        Assert.False(Cancel)
        AnswerDialogs(Sub() Assert.False(F.AskForSave(Cancel, "letter.rtf")), DialogResult.No)
        Assert.False(Cancel)
        AnswerDialogs(Sub() Assert.False(F.AskForSave(Cancel, "letter.rtf")), DialogResult.Cancel)
        Assert.True(Cancel)
        F.Dispose()
    End Sub

    <Fact>
    Sub FolderFieldChoosesAFolderAndRemembersIt()
        Licensed()
        Dim Folder = NewTempDir("dirbox")
        Dim Name = NewLayoutName("Dir")
        Dim Host As New System.Windows.Forms.Form
        Dim Box As New DirSelectionBox With {.LayoutName = Name, .DefaultDir = New cc.NorlaRix.Data.Dir(Folder)}
        Host.Controls.Add(Box)
        Host.Show()
        Dim Chosen As cc.NorlaRix.Data.Dir = Nothing
        Dim Changes As New List(Of Boolean)
        AddHandler Box.AfterDirBoxSelection, Sub(s, e) Chosen = e.Dir
        AddHandler Box.AfterChange, Sub(s, e) Changes.Add(e.IsChanged)

        Dim Boxes = AnswerDialogs(Sub() Box.SelectDir())

        Assert.Single(Boxes)
        Assert.Equal(Path.GetFullPath(Folder), Path.GetFullPath(Box.Text))
        Assert.Equal(Box.Text, Chosen.LongName)
        Assert.True(Box.IsChanged)
        Assert.True(Box.HasValidDir)
        Box.SetSaved()
        Assert.Equal({True, False}, Changes)

        Dim Later As New DirSelectionBox With {.LayoutName = Name}
        Assert.Equal(Box.Text, Later.DefaultDir.LongName)
        Host.Close()
    End Sub

    <Fact>
    Sub FileFieldChoosesAFileAndStoresItsFolder()
        Licensed()
        Dim Folder = NewTempDir("filebox")
        File.WriteAllText(Path.Combine(Folder, "a.txt"), "a")
        Dim Name = NewLayoutName("File")
        Dim Host As New System.Windows.Forms.Form
        Dim Box As New FileSelectionBox With {.LayoutName = Name, .DefaultDir = New cc.NorlaRix.Data.Dir(Folder), .DefaultName = "a.txt"}
        Host.Controls.Add(Box)
        Host.Show()
        Dim Chosen As cc.NorlaRix.Data.File = Nothing
        AddHandler Box.AfterFileBoxSelection, Sub(s, e) Chosen = e.File

        Dim Boxes = AcceptDialogs(Sub() Box.SelectFile())

        Assert.Single(Boxes)
        Assert.Equal(Path.GetFullPath(Path.Combine(Folder, "a.txt")), Path.GetFullPath(Box.Text))
        Assert.Equal(Box.Text, Chosen.LongName)
        Assert.True(Box.IsChanged)
        Assert.True(Box.HasValidFile)
        Dim Stored = cc.My.LayoutMaster.RegistrySettingBag(Name)
        Assert.Equal("a.txt", Stored.TextValue("DefaultName"))
        Assert.Equal(Path.GetFullPath(Folder), Path.GetFullPath(Stored.DirValue("DefaultDir").LongName))
        Host.Close()
    End Sub

    ''' <summary>Text set by code leaves the field unchanged; a cancelled BeforeFileBoxSelection opens no dialog.</summary>
    <Fact>
    Sub FileFieldSetByCodeIsUnchangedAndCanBeVetoed()
        Licensed()
        Dim Box As New FileSelectionBox
        Dim ValueChanges As Integer
        AddHandler Box.AfterValueChange, Sub(s, e) ValueChanges += 1
        Box.SetData(New cc.NorlaRix.Data.File(Path.Combine(NewTempDir("set"), "b.txt")))
        Assert.False(Box.IsChanged)
        Assert.Equal(1, ValueChanges)
        AddHandler Box.BeforeFileBoxSelection, Sub(s, e) e.Cancel = True
        Assert.Empty(AnswerDialogs(Sub() Box.SelectFile()))
        Box.Dispose()
    End Sub

    Public Class Letter
        Public Property Title As String = "Draft"
        Public Property Pages As Integer = 1
    End Class

    <Fact>
    Sub PropertyDialogEditsTheObject()
        Licensed()
        Dim Item As New Letter
        Dim Dialog As New PropertyGridForm
        Dialog.Fill("Letter", Item)
        Dialog.Show()
        Assert.Equal("Letter", Dialog.Text)
        Assert.Same(Item, Dialog.PropertyGrid.SelectedObject)
        Assert.False(Dialog.Changed)

        Dim Root As GridItem = Dialog.PropertyGrid.SelectedGridItem
        Do While Root.Parent IsNot Nothing : Root = Root.Parent : Loop
        Dim Entry = Root.GridItems.Cast(Of GridItem).SelectMany(Function(g) If(g.GridItems.Count > 0, g.GridItems.Cast(Of GridItem), {g})).First(Function(g) g.Label = "Title")
        Dim Err As String = Nothing
        CObj(Entry).SetValue("Final", Err)
        Assert.Equal("Final", Item.Title)
        Assert.True(Dialog.Changed)

        Dialog.Cancel_Button.PerformClick()
        Assert.True(Dialog.IsDisposed)
    End Sub

End Class
