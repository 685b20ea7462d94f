Imports cc.NorlaRix.Control
Imports cc.NorlaRix.Control.Text
Imports cc.NorlaRix.Control.TreeCln
Imports cc.NorlaRix.Control.Bars

''' <summary>
''' 009: opens one group of the WinForms controls by name in a window. Input: name [seconds];
''' with seconds the window closes by itself. Names: form, dirbox, filebox, rtf, treecln,
''' standard, bars, progress, taskbar, menu, undo, validation, propertygrid.
''' </summary>
Module ControlsExample

    Function Run(Args As String()) As Integer
        If Args.Length = 0 Then
            Console.WriteLine("usage: Examples controls <form|dirbox|filebox|rtf|treecln|standard|bars|progress|taskbar|menu|undo|validation|propertygrid> [seconds]")
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixExamples"
        Dim Host As System.Windows.Forms.Form = New System.Windows.Forms.Form With {.Size = New Drawing.Size(640, 480), .Text = "009 " & Args(0)}
        Select Case Args(0).ToLowerInvariant
            Case "form"
                Dim F As New cc.NorlaRix.Control.Form With {.FormBorderStyle = FormBorderStyle.Sizable, .Text = "009 form (keeps its bounds)"}
                F.LayoutName = "ExampleForm"
                Host = F
            Case "dirbox"
                Dim Box As New DirSelectionBox With {.Dock = DockStyle.Top, .LayoutName = "ExampleDirBox", .IsAllowOpen = True}
                AddHandler Box.AfterDirBoxSelection, Sub(s, e) Console.WriteLine("folder: " & e.Dir.LongName)
                Box.Fill()
                Host.Controls.Add(Box)
            Case "filebox"
                Dim Box As New FileSelectionBox With {.Dock = DockStyle.Top, .LayoutName = "ExampleFileBox"}
                AddHandler Box.AfterFileBoxSelection, Sub(s, e) Console.WriteLine("file: " & e.File.LongName)
                Host.Controls.Add(Box)
            Case "rtf"
                Dim Editor As New RtfText With {.Dock = DockStyle.Fill}
                Dim Menu As New ExampleRichTextMenu With {.Dock = DockStyle.Top}
                Host.Controls.AddRange({Editor, Menu})
                Editor.Fill(Menu)
            Case "treecln"
                Dim Editor As New TreeClnsEditor With {.Dock = DockStyle.Fill, .NewEntryText = "<new>", .CanReorder = True}
                Host.Controls.Add(Editor)
                Editor.Fill(New ExampleEntries From {New ExampleEntry("Fruit", "Apple", "Pear"), New ExampleEntry("Vegetables", "Leek")})
            Case "standard"
                Dim List As New Standard.ListView With {.Dock = DockStyle.Fill, .View = View.Details, .HeaderStyle = ColumnHeaderStyle.Clickable}
                List.Columns.Add("Name", "Name", 120)
                List.Columns.Add("Date", "Date", 120)
                List.Items.Add(New ListViewItem({"Cecil", "2024-03-01"}))
                List.Items.Add(New ListViewItem({"Anna", "2025-01-15"}))
                List.SetLayout("ExampleList")
                AddHandler List.EditAction, Sub(s, e) Console.WriteLine("edit action: " & e.EditAction.ToString)
                Dim Combo As New Standard.ComboBox With {.Dock = DockStyle.Top}
                Combo.Fill({"Red", "Green"})
                Dim Text As New Standard.TextBox With {.Dock = DockStyle.Top}
                Dim Split As New Standard.Splitter With {.Dock = DockStyle.Left}
                Dim Side As New Standard.Panel With {.Dock = DockStyle.Left, .Width = 120}
                Dim Button As New Standard.Button With {.Dock = DockStyle.Bottom, .Text = "OK"}
                AddHandler Button.Click, Sub(s, e) Console.WriteLine("button: " & Text.Text)
                Host.Controls.AddRange({List, Split, Side, Text, Combo, Button})
                Split.SetLayout("ExampleSplit")
            Case "bars"
                Dim Items As New ItemsBar
                Items.DoStates(New ItemsEditorStates With {.CanAdd = True, .CanEdit = True})
                AddHandler Items.ItemsBarEditAction, Sub(s, e) Console.WriteLine("items bar: " & e.EditAction.ToString)
                Dim Item As New ItemBar
                Item.EnableSave(True)
                AddHandler Item.ItemBarEditAction, Sub(s, e) Console.WriteLine("item bar: " & e.EditAction.ToString)
                Host.Controls.AddRange({Item, Items})
            Case "progress"
                Dim Source As New ExampleProgress
                Dim Bar As New ProgressStepBar With {.Dock = DockStyle.Top}
                Dim Info As New ProgressStepBarInfo With {.Dock = DockStyle.Fill}
                Host.Controls.AddRange({Info, Bar})
                Bar.ProgressStepBarList = Source
                Info.ProgressBarList = Source
                Source.Start()
            Case "taskbar"
                Dim F As New TaskbarIconProgressForm With {.Text = "009 taskbar progress", .IconProgressMaximum = 100}
                F.IconProgressState = IconProgressStates.Normal
                F.IconProgressValue = 40
                Host = F
            Case "menu"
                Dim Strip As New ToolStrip With {.Dock = DockStyle.Top}
                Dim Item As New Bar.BarItem("bSave", "Save")
                Dim Button As New ToolStripButton
                Strip.Items.Add(Button)
                Item.BoundItem = Button
                AddHandler Button.Click, Sub(s, e) Console.WriteLine("clicked: " & Item.Name)
                Host.Controls.Add(Strip)
                Host.ContextMenuStrip = New Menu.ContextMenuStrip(Strip.Items)
            Case "undo"
                Dim Master As New UnDo.UnDoMaster
                Dim A As New Standard.TextBox With {.Dock = DockStyle.Top, .UnDoMaster = Master, .UnDoText = "A"}
                Dim B As New Standard.TextBox With {.Dock = DockStyle.Top, .UnDoMaster = Master, .UnDoText = "B"}
                Dim Undo As New System.Windows.Forms.Button With {.Dock = DockStyle.Bottom, .Text = "Undo"}
                AddHandler Undo.Click, Sub(s, e) Master.UnDo()
                AddHandler Master.UnDoChanged, Sub(s, e) Console.WriteLine("can undo: " & e.CanUnDo)
                Host.Controls.AddRange({B, A, Undo})
            Case "validation"
                Dim Root As New Validation("Customer")
                Root.AddChild("Name").SetEmptyField()
                Root.AddError("Zip", "Missing value")
                Dim Tree As New TreeView With {.Dock = DockStyle.Fill}
                Dim Node = Tree.Nodes.Add(Root.TreeItem.Text)
                For Each Child As cc.NorlaRix.Build.ITreeItem In Root.TreeItem.SubItems
                    Node.Nodes.Add(Child.Text)
                Next
                Tree.ExpandAll()
                Host.Controls.Add(Tree)
                Console.WriteLine("errors: " & Root.GetErrorsCount)
            Case "propertygrid"
                Dim F As New PropertyGridForm
                F.Fill(New Drawing.Font("Serif", 10))
                Host = F
            Case Else
                Console.WriteLine("unknown control group: " & Args(0))
                Return 1
        End Select
        If Args.Length > 1 Then
            Dim Timer As New Timer With {.Interval = CInt(Args(1)) * 1000}
            AddHandler Timer.Tick, Sub() Host.Close()
            Timer.Start()
        End If
        Application.Run(Host)
        Return 0
    End Function

End Module

''' <summary>The host's toolbar for RtfText: a few buttons that send their commands; it shows the states the editor sets.</summary>
Class ExampleRichTextMenu
    Inherits ToolStrip
    Implements IRichTextMenu

    Public Event BeforeCommand(sender As Object, e As RichTextMenuBeforeEventArgs) Implements IRichTextMenu.BeforeCommand
    Public Event AfterCommand(sender As Object, e As RichTextMenuEventArgs) Implements IRichTextMenu.AfterCommand
    Private ReadOnly bBold As ToolStripButton

    Sub New()
        MyBase.New(New ToolStripItem() {})
        Add("New", CommandIds.CmdNew)
        Add("Open", CommandIds.CmdOpen)
        Add("Save", CommandIds.CmdSave)
        Add("Find", CommandIds.CmdFind)
        Add("Preview", CommandIds.CmdPreview)
        bBold = Add("Bold", CommandIds.CmdFontBold)
    End Sub

    Private Function Add(Text As String, Command As CommandIds) As ToolStripButton
        Dim Button As New ToolStripButton(Text)
        AddHandler Button.Click, Sub()
                                     Dim e As New RichTextMenuBeforeEventArgs(Command, Nothing)
                                     RaiseEvent BeforeCommand(Me, e)
                                     If Not e.Cancel Then RaiseEvent AfterCommand(Me, e)
                                 End Sub
        Items.Add(Button)
        Return Button
    End Function

    Public Sub Fill() Implements IRichTextMenu.Fill
    End Sub
    Public Property BoldChecked As Boolean Implements IRichTextMenu.BoldChecked
        Get
            Return bBold.Checked
        End Get
        Set(value As Boolean)
            bBold.Checked = value
        End Set
    End Property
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

''' <summary>The host's data of the list editor: a level of named entries, each with the next level in Items.</summary>
Public Class ExampleEntries
    Inherits List(Of ITreeClnItem)
    Implements ITreeCln
    Public Property ActiveItem As ITreeClnItem Implements ITreeCln.ActiveItem
    Default Public ReadOnly Property ById(IdNum As Long) As ITreeClnItem Implements ITreeCln.Item
        Get
            Return MyBase.Item(CInt(IdNum))
        End Get
    End Property
    Private ReadOnly Property CountOf As Integer Implements ITreeCln.Count
        Get
            Return Count
        End Get
    End Property
    Public ReadOnly Property IsEmpty As Boolean Implements ITreeCln.IsEmpty
        Get
            Return Count = 0
        End Get
    End Property
    Private Function AddNew() As ITreeClnItem Implements ITreeCln.Add
        Dim Entry As New ExampleEntry("")
        Add(Entry)
        Return Entry
    End Function
    Public Function Paste(Item As ITreeClnItem) As ITreeClnItem Implements ITreeCln.Paste
        Add(Item)
        Return Item
    End Function
    Private Sub RemoveItem(Item As ITreeClnItem) Implements ITreeCln.Remove
        Remove(Item)
    End Sub
    Public Sub MoveUp(Index As Integer) Implements ITreeCln.MoveUp
        Dim Entry = MyBase.Item(Index)
        RemoveAt(Index)
        Insert(Index - 1, Entry)
    End Sub
    Public Sub MoveDown(Index As Integer) Implements ITreeCln.MoveDown
        Dim Entry = MyBase.Item(Index)
        RemoveAt(Index)
        Insert(Index + 1, Entry)
    End Sub
    Private Function AsArray() As ITreeClnItem() Implements ITreeCln.ToArray
        Return ToArray()
    End Function
    Private Function Enumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

Public Class ExampleEntry
    Implements ITreeClnItem
    Sub New(Text As String, ParamArray SubTexts As String())
        Me.Text = Text
        For Each S In SubTexts
            Items.Add(New ExampleEntry(S))
        Next
    End Sub
    Public Property Text As String Implements ITreeClnItem.Text
    Public ReadOnly Property Items As New ExampleEntries
    Private ReadOnly Property SubItems As ITreeCln Implements ITreeClnItem.Items
        Get
            Return Items
        End Get
    End Property
    Public Function Clone() As ITreeClnItem Implements ITreeClnItem.Clone
        Return New ExampleEntry(Text, Items.Select(Function(e) e.Text).ToArray)
    End Function
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

''' <summary>The host's long job: 5 steps of 20 units, one unit every 50 ms.</summary>
Class ExampleProgress
    Implements IProgressStepBarList
    Private WithEvents Clock As New Timer With {.Interval = 50}
    Public ReadOnly Property ProgressBarMax As Integer = 100 Implements IProgressBarList.ProgressBarMax
    Public Property ProgressBarValue As Integer Implements IProgressBarList.ProgressBarValue
    Public ReadOnly Property ProgressBarStepMax As Integer = 20 Implements IProgressStepBarList.ProgressBarStepMax
    Public Property ProgressBarStepValue As Integer Implements IProgressStepBarList.ProgressBarStepValue
    Public Event ProgressChanged(sender As Object, e As ProgressBarListEventArgs) Implements IProgressBarList.ProgressChanged
    Public Event ProgressEnded(sender As Object, e As ProgressBarListEventArgs) Implements IProgressBarList.ProgressEnded
    Public Event ProgressStepChanged(sender As Object, e As ProgressStepBarListEventArgs) Implements IProgressStepBarList.ProgressStepChanged
    Public Event ProgressStepEnded(sender As Object, e As ProgressStepBarListEventArgs) Implements IProgressStepBarList.ProgressStepEnded
    Sub Start()
        Clock.Start()
    End Sub
    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        ProgressBarValue += 1
        ProgressBarStepValue = (ProgressBarValue - 1) Mod ProgressBarStepMax + 1
        RaiseEvent ProgressChanged(Me, New ProgressBarListEventArgs(Me))
        RaiseEvent ProgressStepChanged(Me, New ProgressStepBarListEventArgs(Me))
        If ProgressBarValue = ProgressBarMax Then
            Clock.Stop()
            RaiseEvent ProgressStepEnded(Me, New ProgressStepBarListEventArgs(Me))
            RaiseEvent ProgressEnded(Me, New ProgressBarListEventArgs(Me))
        End If
    End Sub
End Class
