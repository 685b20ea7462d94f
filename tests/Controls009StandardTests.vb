Imports cc.NorlaRix.Control
Imports cc.NorlaRix.Control.Standard

''' <summary>009: the standard controls with their extras, shown under Xvfb.</summary>
<Collection("Windows")>
Public Class Controls009StandardTests

    Private Shared Function NewList(Host As System.Windows.Forms.Form) As Standard.ListView
        Dim List As New Standard.ListView With {.View = View.Details, .HeaderStyle = ColumnHeaderStyle.Clickable, .Dock = DockStyle.Fill}
        List.Columns.Add("Name", "Name", 100)
        List.Columns.Add("Date", "Date", 100)
        For Each Row In {({"Cecil", "2024-03-01"}), ({"Anna", "2025-01-15"}), ({"Bert", "2023-07-30"})}
            List.Items.Add(New ListViewItem(Row) With {.Tag = Row(0)})
        Next
        Host.Controls.Add(List)
        Return List
    End Function

    Private Shared Function Names(List As Standard.ListView) As String
        Return String.Join(",", List.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    <Fact>
    Sub ListViewSortsByColumnAndKeepsItsLayout()
        Licensed()
        Dim Name = "Test009List" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim Host As New System.Windows.Forms.Form
        Dim List = NewList(Host)
        Host.Show()
        List.SetLayout(Name)

        List.Sort(0)
        Assert.Equal("Anna,Bert,Cecil", Names(List))
        List.Sort(1, ColumnDataTypes.DateTime, False)
        Assert.Equal("Anna,Cecil,Bert", Names(List))
        List.Columns(0).Width = 150
        List.SaveLayout()
        Host.Close()

        Dim Again As New System.Windows.Forms.Form
        Dim Restored = NewList(Again)
        Again.Show()
        Restored.SetLayout(Name)
        Assert.Equal(150, Restored.Columns(0).Width)
        Assert.Equal(1, Restored.SortedColumn)
        Assert.Equal(ColumnDataTypes.DateTime, Restored.SortedDataType)
        Assert.False(Restored.SortedAscending)
        Assert.Equal("Anna,Cecil,Bert", Names(Restored))
        ' A data type that a BeforeSort handler sets is the one kept.
        AddHandler Restored.BeforeSort, Sub(s, e) e.DataType = ColumnDataTypes.DateTime
        Restored.Sort(1)
        Assert.Equal(("Bert,Cecil,Anna", ColumnDataTypes.DateTime), (Names(Restored), Restored.SortedDataType))
        Again.Close()
    End Sub

    ''' <summary>A column clicked again sorts the other way; a cancelled BeforeSort leaves the order.</summary>
    <Fact>
    Sub ListViewColumnClickTurnsTheOrderAndCanBeCancelled()
        Licensed()
        Dim Host As New System.Windows.Forms.Form
        Dim List = NewList(Host)
        Host.Show()
        List.Sort(0)
        Dim Click = GetType(System.Windows.Forms.ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Click.Invoke(List, {New ColumnClickEventArgs(0)})
        Assert.Equal("Cecil,Bert,Anna", Names(List))
        AddHandler List.BeforeSort, Sub(s, e) e.Cancel = True
        Click.Invoke(List, {New ColumnClickEventArgs(0)})
        Assert.Equal("Cecil,Bert,Anna", Names(List))
        Host.Close()
    End Sub

    <Fact>
    Sub ListViewTurnsKeysIntoEditActions()
        Licensed()
        Dim Host As New System.Windows.Forms.Form
        Dim List = NewList(Host)
        Host.Show()
        Dim Actions As New List(Of String)
        AddHandler List.EditAction, Sub(s, e) Actions.Add(e.EditAction.ToString & ":" & CStr(e.Tag))
        Dim Key = GetType(System.Windows.Forms.ListView).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Key.Invoke(List, {New KeyEventArgs(Keys.Delete)})
        List.Items(1).Selected = True
        Assert.True(List.States.CanDelete)
        Key.Invoke(List, {New KeyEventArgs(Keys.Delete)})
        Key.Invoke(List, {New KeyEventArgs(Keys.Insert)})
        Key.Invoke(List, {New KeyEventArgs(Keys.C Or Keys.Control)})
        Assert.Equal({"Delete:Anna", "Add:Anna", "Copy:Anna"}, Actions)
        Host.Close()
    End Sub

    <Fact>
    Sub SplitterKeepsItsPosition()
        Licensed()
        Dim Name = "Test009Split" & Guid.NewGuid.ToString("N").Substring(0, 8)
        For Each Position In {160, 0}
            Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(400, 300)}
            Dim Split As New Standard.Splitter With {.Dock = DockStyle.Left}
            Host.Controls.AddRange({New Standard.Panel With {.Dock = DockStyle.Fill}, Split, New Standard.Panel With {.Dock = DockStyle.Left, .Width = 100}})
            Host.Show()
            Split.SetLayout(Name)
            If Position > 0 Then Split.SplitPosition = Position Else Assert.Equal(160, Split.SplitPosition)
            Host.Close()
        Next
    End Sub

    <Fact>
    Sub ListBoxWithNewEntryRowAddsEditsAndMoves()
        Licensed()
        Dim Host As New System.Windows.Forms.Form
        Dim Edit As New Standard.TextBox
        Dim Save As New Standard.Button, Up As New Standard.Button
        Dim List As New Standard.ListBox With {.HasNewEntryItem = True, .NewEntryText = "<new>", .EditTextBox = Edit, .EndEditButton = Save, .UpButton = Up}
        Host.Controls.AddRange({List, Edit, Save, Up})
        Host.Show()
        List.Fill({"one", "two"})
        Assert.Equal(0, List.SelectedIndex)
        Assert.True(List.IsNewEntry)
        Edit.Text = "three"
        Save.PerformClick()
        Assert.Equal({"<new>", "one", "two", "three"}, List.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
        Assert.Equal(3, List.SelectedIndex)
        Up.PerformClick()
        Assert.Equal({"<new>", "one", "three", "two"}, List.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
        List.SelectedIndex = 1
        Assert.False(List.UpEnabled)
        Edit.Text = "first"
        Save.PerformClick()
        Assert.Equal("first", List.Items(1).ToString)
        Host.Close()
    End Sub

    <Fact>
    Sub ComboBoxTextBoxAndButtonDoTheirExtras()
        Dim Combo As New Standard.ComboBox
        Combo.Fill({"Red", "Green"})
        Assert.True(Combo.SelectItem("green"))
        Assert.Equal(1, Combo.SelectedIndex)
        Assert.False(Combo.SelectItem("Blue"))

        Dim Text As New Standard.TextBox
        Dim Entered As Integer
        AddHandler Text.EnterKeyDown, Sub(s, e) Entered += 1
        GetType(System.Windows.Forms.TextBox).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Text, {New KeyEventArgs(Keys.Enter)})
        Assert.Equal(1, Entered)
        Text.AutoCompleteList = New ArrayList From {"Alpha"}
        Assert.Equal(AutoCompleteMode.SuggestAppend, Text.AutoCompleteMode)

        Dim Button As New Standard.Button
        Dim Clicks As New List(Of Bar.CommandItemArgs)
        AddHandler DirectCast(Button, Bar.ICommandItems).Click, Sub(s, e) Clicks.Add(e)
        Button.DoClick()
        Assert.Single(Clicks)
    End Sub

End Class
