Imports cc.NorlaRix.Control
Imports cc.NorlaRix.Control.Bars

''' <summary>The host's long job as a progress source: an overall count and the count of the step it is in.</summary>
Public Class Host009Progress
    Implements IProgressStepBarList
    Public Property ProgressBarMax As Integer Implements IProgressBarList.ProgressBarMax
    Public Property ProgressBarValue As Integer Implements IProgressBarList.ProgressBarValue
    Public Property ProgressBarStepMax As Integer Implements IProgressStepBarList.ProgressBarStepMax
    Public Property ProgressBarStepValue As Integer Implements IProgressStepBarList.ProgressBarStepValue
    Public Event ProgressChanged(sender As Object, e As ProgressBarListEventArgs) Implements IProgressBarList.ProgressChanged
    Public Event ProgressEnded(sender As Object, e As ProgressBarListEventArgs) Implements IProgressBarList.ProgressEnded
    Public Event ProgressStepChanged(sender As Object, e As ProgressStepBarListEventArgs) Implements IProgressStepBarList.ProgressStepChanged
    Public Event ProgressStepEnded(sender As Object, e As ProgressStepBarListEventArgs) Implements IProgressStepBarList.ProgressStepEnded
    Public Sub Report(Value As Integer, Max As Integer, StepValue As Integer, StepMax As Integer)
        ProgressBarValue = Value : ProgressBarMax = Max : ProgressBarStepValue = StepValue : ProgressBarStepMax = StepMax
        RaiseEvent ProgressChanged(Me, New ProgressBarListEventArgs(Me))
        RaiseEvent ProgressStepChanged(Me, New ProgressStepBarListEventArgs(Me))
    End Sub
    Public Sub Finish()
        RaiseEvent ProgressStepEnded(Me, New ProgressStepBarListEventArgs(Me))
        RaiseEvent ProgressEnded(Me, New ProgressBarListEventArgs(Me))
    End Sub
End Class

''' <summary>009: the edit bars, the progress bars and panels and the menu model, shown under Xvfb.</summary>
<Collection("Windows")>
Public Class Controls009BarTests

    ''' <summary>A click on a bar's button as the mouse gives it.</summary>
    Private Shared Sub Click(Item As ToolStripItem)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Item.Owner, {New ToolStripItemClickedEventArgs(Item)})
    End Sub

    <Fact>
    Sub ItemsBarAndItemBarRaiseTheAllowedActions()
        Dim Host As New System.Windows.Forms.Form
        Dim Items As New ItemsBar With {.Language = cc.World.LanguageIds.English}
        Dim Item As New ItemBar
        Host.Controls.AddRange({Items, Item})
        Host.Show()
        Dim Actions As New List(Of String)
        AddHandler Items.ItemsBarEditAction, Sub(s, e) Actions.Add(e.EditAction.ToString)
        AddHandler Item.ItemBarEditAction, Sub(s, e) Actions.Add("Item" & e.EditAction.ToString)
        Assert.Equal("Delete", Items.bDel.Text)

        Items.DoStates(New ItemsEditorStates With {.CanAdd = True})
        Assert.False(Items.bDel.Enabled)
        Click(Items.bDel)
        Items.DoEditAction(EditItemsActions.Delete)
        Click(Items.bNew)
        Click(Items.bPaste)
        Items.DoStates(New ItemsEditorStates With {.CanAdd = True, .CanDelete = True})
        Click(Items.bDel)
        Click(Item.bOk)
        Item.EnableSave(True)
        Click(Item.bOk)
        Assert.Equal({"Add", "Paste", "Delete", "ItemSave"}, Actions)
        Items.ImageSize = BarImageSizes.i16
        Assert.Equal(New Drawing.Size(16, 16), Items.ImageScalingSize)
        Host.Close()
    End Sub

    <Fact>
    Sub ProgressBarsAndPanelsFollowTheirSource()
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(500, 400)}
        Dim Bar As New ProgressStepBar With {.Dock = DockStyle.Top, .Height = 20, .AutoHide = True}
        Dim Panel As New ProgressStepBarInfo With {.Dock = DockStyle.Fill, .AutoHide = True}
        Host.Controls.AddRange({Panel, Bar})
        Host.Show()
        Dim Source As New Host009Progress With {.ProgressBarMax = 40, .ProgressBarValue = 10, .ProgressBarStepMax = 8, .ProgressBarStepValue = 2}
        Bar.ProgressStepBarList = Source
        Panel.ProgressBarList = Source
        Assert.Equal(10, Bar.ProgressBar1.Value)
        Assert.Equal(40, Bar.ProgressBar1.Maximum)
        Assert.Equal(2, Bar.ProgressStepBar1.Value)
        Assert.Equal("2/8", Panel.LabelStep1.Text)
        Assert.Equal("10", Panel.lLabelValue.Text)
        Assert.Equal("25%", Panel.lLabelValue1.Text)
        Assert.Equal("30", Panel.lLabelDiff.Text)
        Assert.Equal("75%", Panel.lLabelDiff1.Text)
        Assert.Equal("40", Panel.lLabelMax.Text)

        Source.Report(20, 40, 3, 8)
        Assert.Equal(3, Bar.ProgressStepBar1.Value)
        Assert.Equal("3/8", Panel.LabelStep1.Text)
        ' The figures show: each label, drawn as on the screen, holds the dark pixels of its text
        For Each Label In {Panel.lLabelValue, Panel.lLabelDiff1, Panel.lLabelMax2}
            Using Image As New Drawing.Bitmap(Label.Width, Label.Height)
                Label.DrawToBitmap(Image, New Drawing.Rectangle(Drawing.Point.Empty, Label.Size))
                Assert.True(Enumerable.Range(0, Image.Width * Image.Height).Select(Function(i) Image.GetPixel(i Mod Image.Width, i \ Image.Width)).Any(Function(c) c.A = 255 AndAlso c.GetBrightness < 0.5), Label.Name & ": " & Label.Text)
            End Using
        Next
        Source.Finish()
        Assert.False(Bar.Visible)
        Assert.False(Panel.Visible)
        Host.Close()
    End Sub

    <Fact>
    Sub TaskbarProgressKeepsItsStateValueAndMaximum()
        Dim Form As New TaskbarIconProgressForm
        Form.Show()
        Form.IconProgressMaximum = 100
        Form.IconProgressValue = 40
        Form.IconProgressState = IconProgressStates.Normal
        Form.IconProgressValue = 150
        Assert.Equal(40, Form.IconProgressValue)
        Form.IconProgressMaximum = 30
        Assert.Equal(30, Form.IconProgressValue)
        Assert.Equal(IconProgressStates.Normal, Form.IconProgressState)
        Assert.Throws(Of ComponentModel.InvalidEnumArgumentException)(Sub() Form.IconProgressState = CType(3, IconProgressStates))
        Form.Close()
    End Sub

    <Fact>
    Sub MenuModelPushesItsStateToTheBoundItems()
        Dim Button As New ToolStripButton
        Dim Item As New Bar.BarItem("bSave", "Save")
        Dim Changed As New List(Of String)
        AddHandler Item.EnabledChanged, Sub(s, e) Changed.Add("Enabled:" & e.Bar.Name)
        AddHandler Item.BarAdded, Sub(s, e) Changed.Add("Added:" & e.Item.Name)
        Item.BoundItem = Button
        Assert.Equal("Save", Button.Text)
        Item.Enabled = False
        Item.Checked = True
        Assert.False(Button.Enabled)
        Assert.True(Button.Checked)
        Item.SubItems.Add(New Bar.BarItem("bSaveAs", "Save as"))
        Assert.Equal({"Enabled:bSave", "Added:bSaveAs"}, Changed)

        Dim Group As New Bar.Ribbon.RibbonBar("File") With {.Text = "File"}
        Dim Strip As New ToolStrip
        Group.BoundItem = Strip
        Assert.Equal("File", Strip.Text)
        Dim Added As Bar.IBarItem = Nothing
        AddHandler Group.BarAdded, Sub(s, e) Added = e.Item
        Dim Ribbon As New Bar.Ribbon.RibbonBarItem("bPrint") With {.Text = "Print"}
        Group.Items.Add(Ribbon)
        Assert.Same(Ribbon, Added)
        Assert.Same(Group, New Bar.Ribbon.RibbonBarItems(Group).Bar)
    End Sub

    <Fact>
    Sub ContextMenuCopiesTheToolbarAndForwardsClicks()
        Dim Host As New System.Windows.Forms.Form
        Dim Strip As New ToolStrip
        Dim Save As New ToolStripButton("Save") With {.Name = "bSave"}
        Dim Bold As New ToolStripButton("Bold") With {.Name = "bBold", .Checked = True}
        Strip.Items.AddRange({Save, New ToolStripSeparator, Bold})
        Host.Controls.Add(Strip)
        Host.Show()
        Dim Saved As Integer
        AddHandler Save.Click, Sub(s, e) Saved += 1

        Dim Menu As New Menu.ContextMenuStrip(Strip.Items)
        Assert.Equal(3, Menu.Items.Count)
        Assert.True(Menu.Contains("bBold"))
        Assert.True(DirectCast(Menu("bBold"), ToolStripMenuItem).Checked)
        Save.Enabled = False
        Menu.SetStates()
        Assert.False(Menu("bSave").Enabled)
        Save.Enabled = True
        Menu.SetStates()
        Menu("bSave").PerformClick()
        Assert.Equal(1, Saved)
        Host.Close()
    End Sub

End Class
