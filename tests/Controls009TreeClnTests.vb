Imports cc.NorlaRix.Control.TreeCln
Imports cc.NorlaRix.Control.UnDo

''' <summary>009: the multi-level list editor and the undo service, shown under Xvfb.</summary>
<Collection("Windows")>
Public Class Controls009TreeClnTests

    Private Host As System.Windows.Forms.Form
    Private Editor As TreeClnsEditor
    Private Data As Examples.ExampleEntries

    Private Sub Open()
        Licensed()
        Host = New System.Windows.Forms.Form With {.Size = New Drawing.Size(600, 700)}
        Editor = New TreeClnsEditor With {.Dock = DockStyle.Fill, .NewEntryText = "<new>", .CanReorder = True}
        Host.Controls.Add(Editor)
        Host.Show()
        Data = New Examples.ExampleEntries From {New Examples.ExampleEntry("Fruit", "Apple", "Pear"), New Examples.ExampleEntry("Veg", "Leek")}
        Editor.Fill(Data)
    End Sub

    Private Shared Function Texts(Entries As Examples.ExampleEntries) As String
        Return String.Join(",", Entries.Select(Function(e) e.Text))
    End Function

    Private Shared Function Rows(Panel As ValuePanel) As String
        Return String.Join(",", Panel.ListBox1.Items.Cast(Of Object).Select(Function(o) o.ToString))
    End Function

    ''' <summary>Selects a row, which moves on to the next level, and comes back to the row's level as a click into it does.</summary>
    Private Shared Sub Pick(Panel As ValuePanel, Row As Integer)
        Panel.ListBox1.SelectedIndex = Row
        Panel.Parent.Expand()
    End Sub

    Private Shared Sub Enter(Panel As ValuePanel, Row As Integer, Text As String)
        Pick(Panel, Row)
        Panel.TextBox1.Text = Text
        Panel.ButtonSave.PerformClick()
    End Sub

    <Fact>
    Sub EntriesAreAddedRenamedMovedCopiedAndDeleted()
        Open()
        Dim Top = Editor.TreeClnEditors(0).ValuePanel1
        Dim Changes As Integer
        AddHandler Editor.Changed, Sub(s, e) Changes += 1
        Assert.Equal("<new>,Fruit,Veg", Rows(Top))

        Enter(Top, 0, "Nuts")
        Assert.Equal("Fruit,Veg,Nuts", Texts(Data))
        Assert.Equal("<new>,Fruit,Veg,Nuts", Rows(Top))
        Enter(Top, 2, "Vegetables")
        Assert.Equal("Fruit,Vegetables,Nuts", Texts(Data))
        Assert.True(Changes > 0)

        Pick(Top, 3)
        Top.ButtonUp.PerformClick()
        Assert.Equal("Fruit,Nuts,Vegetables", Texts(Data))
        Assert.Equal("<new>,Fruit,Nuts,Vegetables", Rows(Top))

        Pick(Top, 1)
        Top.ButtonCopy.PerformClick()
        Assert.True(Top.ButtonPaste.Enabled)
        Top.Parent.Expand()
        Top.ButtonPaste.PerformClick()
        Assert.Equal("Fruit,Nuts,Vegetables,Fruit", Texts(Data))
        Assert.Equal("Apple,Pear", Texts(DirectCast(Data(3), Examples.ExampleEntry).Items))
        Assert.NotSame(Data(0), Data(3))

        Pick(Top, 2)
        Assert.Empty(AnswerDialogs(Sub() Top.ButtonDelete.PerformClick()))
        Assert.Equal("Fruit,Vegetables,Fruit", Texts(Data))
        Pick(Top, 1)
        Assert.Single(AnswerDialogs(Sub() Top.ButtonDelete.PerformClick(), DialogResult.Yes))
        Assert.Equal("Vegetables,Fruit", Texts(Data))
        Host.Close()
    End Sub

    <Fact>
    Sub OneLevelIsOpenAtATimeAndFollowsTheSelection()
        Open()
        Dim Level0 = Editor.TreeClnEditors(0), Level1 = Editor.TreeClnEditors(1)
        Assert.True(Level0.IsExpanded)
        Assert.False(Level1.IsExpanded)
        Level0.ValuePanel1.ListBox1.SelectedIndex = 1
        Assert.Same(Data(0).Items, Level1.TreeCln)

        Level1.Expand()
        Assert.True(Level1.IsExpanded)
        Assert.False(Level0.IsExpanded)
        Assert.Same(Level1, Editor.ExpandedEditor)
        Assert.Equal("<new>,Apple,Pear", Rows(Level1.ValuePanel1))
        Enter(Level1.ValuePanel1, 0, "Plum")
        Assert.Equal("Apple,Pear,Plum", Texts(DirectCast(Data(0), Examples.ExampleEntry).Items))

        Level0.Expand()
        Assert.True(Level0.IsExpanded)
        Assert.False(Level1.IsExpanded)
        Host.Close()
    End Sub

    ''' <summary>A level whose parent has no entries cannot open.</summary>
    <Fact>
    Sub LevelUnderAnEmptyParentStaysClosed()
        Licensed()
        Host = New System.Windows.Forms.Form With {.Size = New Drawing.Size(600, 700)}
        Editor = New TreeClnsEditor With {.Dock = DockStyle.Fill, .NewEntryText = "<new>"}
        Host.Controls.Add(Editor)
        Host.Show()
        Editor.Fill(New Examples.ExampleEntries)
        Editor.TreeClnEditors(1).Expand()
        Assert.False(Editor.TreeClnEditors(1).IsExpanded)
        Assert.Same(Editor.TreeClnEditors(0), Editor.ExpandedEditor)
        Host.Close()
    End Sub

    <Fact>
    Sub UndoReopensTheLevelThatWasOpen()
        Open()
        Dim Master As New UnDoMaster
        Editor.UnDoMaster = Master
        Dim Level0 = Editor.TreeClnEditors(0), Level1 = Editor.TreeClnEditors(1)
        Level0.ValuePanel1.ListBox1.SelectedIndex = 1
        Level1.Expand()
        Level0.Expand()
        Assert.True(Master.CanUnDo)
        Master.UnDo()
        Assert.True(Level1.IsExpanded)
        Assert.False(Level0.IsExpanded)
        Assert.True(Master.CanReDo)
        Host.Close()
    End Sub

    Private Class Field
        Inherits cc.NorlaRix.Control.Standard.TextBox
        Public Sub Visit(NewText As String)
            OnGotFocus(EventArgs.Empty)
            Text = NewText
            OnLostFocus(EventArgs.Empty)
        End Sub
    End Class

    <Fact>
    Sub UndoMasterGivesBackEarlierValuesOfItsControls()
        Dim Master As New UnDoMaster(2)
        Dim Events As New List(Of Boolean)
        AddHandler Master.UnDoChanged, Sub(s, e) Events.Add(e.CanUnDo)
        Dim Name As New Field With {.Text = "Anna", .UnDoMaster = Master, .UnDoText = "Name"}
        Dim City As New Field With {.Text = "Rome", .UnDoMaster = Master, .UnDoText = "City"}

        Name.Visit("Anna")
        Assert.False(Master.CanUnDo)
        Name.Visit("Berta")
        City.Visit("Oslo")
        Assert.Equal({"City: ", "Name: "}, Master.UnDoInfos.Select(Function(i) i.GetCaption).ToArray)

        Master.UnDo()
        Assert.Equal("Rome", City.Text)
        Master.UnDo()
        Assert.Equal("Anna", Name.Text)
        Assert.False(Master.CanUnDo)
        Master.ReDo()
        Assert.Equal("Berta", Name.Text)
        Assert.True(Master.CanUnDo)

        Name.Visit("Carla")
        City.Visit("Pisa")
        Name.Visit("Dora")
        Assert.Equal(2, Master.UnDoInfos.Count)
        Assert.Equal(True, Events.Last)
        Master.Clear()
        Assert.False(Master.CanUnDo)
    End Sub

End Class
