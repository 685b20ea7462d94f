Imports cc.NorlaRix.Control
Imports cc.NorlaRix.Control.Metro

''' <summary>
''' 010: opens one of the DotNetBar dialogs or fields by name and prints what the user chose. Input:
''' name [seconds]; with seconds the window closes by itself. Names: number, date, color, password,
''' multiline, image, progress, info, file, folder, duration, taxcode, ribbon, contextmenu, rtf,
''' tabs, folding, tiles, grid, keyboard, metroform, pieces.
''' </summary>
Module DCControlsExample

    Function Run(Args As String()) As Integer
        If Args.Length = 0 Then
            Console.WriteLine("usage: Examples dccontrols <number|date|color|password|multiline|image|progress|info|file|folder|duration|taxcode|ribbon|contextmenu|rtf|tabs|folding|tiles|grid|keyboard|metroform|pieces> [seconds]")
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixExamples"
        Dim Seconds As Integer = If(Args.Length > 1, CInt(Args(1)), 0)
        Dim Host As System.Windows.Forms.Form = New System.Windows.Forms.Form With {.Size = New Drawing.Size(640, 480), .Text = "010 " & Args(0)}
        Dim Dialog As System.Windows.Forms.Form = Nothing
        Select Case Args(0).ToLowerInvariant
            Case "number"
                Dim F As New InputNumberForm
                F.Fill()
                F.SetData(12)
                If ShowDialog(F, Seconds) Then Console.WriteLine("number: " & F.GetData())
                Return 0
            Case "date"
                Dim F As New InputDateForm
                F.Fill()
                F.SetData(Today)
                If ShowDialog(F, Seconds) Then Console.WriteLine("date: " & F.GetData())
                Return 0
            Case "color"
                Dim F As New InputColorForm
                F.Fill()
                If ShowDialog(F, Seconds) Then Console.WriteLine("color: " & F.GetData().Name)
                Return 0
            Case "password"
                Dim P As New InputPasswordFormArgs
                P.Passwords.Add("secret")
                If Seconds > 0 Then CloseLater(Seconds)
                Console.WriteLine("password accepted: " & P.AskForPassword())
                Return 0
            Case "multiline"
                Dim F As New InputMultiLineForm
                Dim M As New InputMultiLineFormArgs With {.Context = "Example", .FormText = "Notes", .Value = "one" & vbCrLf & "two"}
                F.SetData(M)
                If ShowDialog(F, Seconds) Then F.GetData(M) : Console.WriteLine("text: " & M.Value)
                Return 0
            Case "image"
                Dim F As New InputImageForm
                Dim I As New InputImageFormArgs With {.Context = "Example", .IsEditable = True, .IsImageSizing = True, .IsMultiImage = True}
                I.ControlValue = New ImageControlValue With {.Image = New Drawing.Bitmap(160, 120)}
                F.SetData(I)
                If ShowDialog(F, Seconds) Then F.GetData(I) : Console.WriteLine("image: " & If(I.ControlValue.Image Is Nothing, "none", I.ControlValue.Image.Size.ToString))
                Return 0
            Case "progress"
                Dim W As New ExampleWork
                Dim F As New ProgressionForm
                F.Fill(New ProgressionFormArgs("010 progress", "Counting", W, W.Progression, True) With {.WorkArgs = 50})
                Console.WriteLine("progress: " & F.ShowDialog().ToString & " after " & W.Steps & " steps")
                Return 0
            Case "info"
                Dim B As New InfoHolderControl With {.Location = New Drawing.Point(10, 10)}
                B.SetText("Name: the full name" & vbCr & "Zip: five digits")
                Host.Controls.Add(B)
            Case "file"
                Dim Field As New FileField With {.Dock = DockStyle.Top, .LayoutName = "ExampleFileField", .IsAllowOpen = True}
                Field.Fill()
                AddHandler Field.AfterSelection, Sub(s, e) Console.WriteLine("file: " & e.File.LongName)
                Host.Controls.Add(Field)
            Case "folder"
                Dim Field As New DirectoryField With {.Dock = DockStyle.Top, .LayoutName = "ExampleDirField", .IsAllowOpen = True}
                Field.Fill()
                AddHandler Field.AfterSelection, Sub(s, e) Console.WriteLine("folder: " & e.Dir.LongName)
                Dim Crumbs As New FileDirSelector With {.Dock = DockStyle.Top}
                Crumbs.Fill()
                Crumbs.SetData(New cc.NorlaRix.Data.Dir(IO.Directory.GetCurrentDirectory))
                AddHandler Crumbs.AfterSelectDir, Sub(s, e) Console.WriteLine("crumb: " & e.Dir.LongName)
                Host.Controls.AddRange({Crumbs, Field})
            Case "duration"
                Dim Field As New TimeSpanField With {.Dock = DockStyle.Top, .IsSeconds = True}
                AddHandler Field.LostFocus, Sub(s, e) Console.WriteLine("duration: " & Field.Value.ToString)
                Host.Controls.AddRange({New TextBox With {.Dock = DockStyle.Top}, Field})
            Case "taxcode"
                Dim Code As New Special.CodiceFiscaleControl With {.Dock = DockStyle.Top, .LabelWidth = 120}
                Dim Vat As New Special.PartitaIvaControl With {.Dock = DockStyle.Top, .LabelWidth = 120, .Text = "Partita IVA"}
                Dim Check As New System.Windows.Forms.Button With {.Dock = DockStyle.Bottom, .Text = "Check"}
                AddHandler Check.Click, Sub()
                                            Dim V As New Validation("Example")
                                            Code.AddErrors(V)
                                            Vat.AddErrors(V)
                                            Console.WriteLine("errors: " & V.GetErrorsCount)
                                        End Sub
                Host.Controls.AddRange({Vat, Code, Check})
            Case "ribbon"
                Dim Ribbon As New DCRibbonControl With {.Dock = DockStyle.Top, .Height = 140}
                Dim Tab As New ExampleRibbonTab("tabStart")
                Dim Group As New Bar.Ribbon.RibbonBar("barFile") With {.Text = "File"}
                Tab.RibbonBars.Add(Group)
                Group.Items.Add(New Bar.Ribbon.RibbonBarItem("open") With {.Text = "Open"})
                Ribbon.AddTabItem(Tab)
                AddHandler DirectCast(Group.BoundItem, DevComponents.DotNetBar.RibbonBar).ItemClick, Sub(s, e) Console.WriteLine("clicked: " & DirectCast(s, DevComponents.DotNetBar.BaseItem).Name)
                Host.Controls.Add(Ribbon)
            Case "contextmenu"
                Dim Bar As New DevComponents.DotNetBar.Bar
                For Each Name In {"Copy", "Paste"}
                    Dim Item As New DevComponents.DotNetBar.ButtonItem(Name.ToLower, Name)
                    AddHandler Item.Click, Sub(s, e) Console.WriteLine("clicked: " & Item.Name)
                    Bar.Items.Add(Item)
                Next
                Dim Box As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .Text = "right-click here"}
                Dim Menu As New DCContextMenu(Box, Bar)
                Host.Controls.Add(Box)
            Case "rtf"
                Dim Ribbon As New Text.RTFRibbon With {.Dock = DockStyle.Top, .DefaultSettings = New Text.RtfTextSettings}
                Dim Editor As New Text.RtfText With {.Dock = DockStyle.Fill}
                Host.Controls.AddRange({Editor, Ribbon})
                Editor.Menu = Ribbon
                AddHandler Ribbon.AfterCommand, Sub(s, e) Console.WriteLine("command: " & e.Command.ToString)
            Case "tabs"
                Dim Strip As New TabStrip With {.Dock = DockStyle.Top}
                For Each Name In {"One", "Two", "Three"}
                    Strip.Tabs.Add(New DevComponents.DotNetBar.SuperTabItem With {.Name = "tab" & Name, .Text = Name})
                Next
                Strip.SetLayout("ExampleTabs")
                AddHandler Strip.AfterTabChange, Sub(s, e) Console.WriteLine("tab: " & e.NewTabItem.Name)
                AddHandler Host.FormClosing, Sub() Strip.SaveLayout()
                Dim Panel As New TabPanel With {.Dock = DockStyle.Fill}
                Panel.Add("TabNotes", "Notes", New TextBox With {.Multiline = True})
                Panel.Add("TabList", "List", New ListBox)
                Host.Controls.AddRange({Panel, Strip})
            Case "folding"
                Dim Panel As New FoldingPanel With {.Dock = DockStyle.Fill, .IsOnlyOneExpanded = True, .IsCloseButton = True}
                Host.Controls.Add(Panel)
                For Each Name In {"Address", "Contacts", "Notes"}
                    Panel.FoldingPanelItems.AddPanel(Name, New TextBox With {.Name = "tx" & Name, .Multiline = True, .Height = 80})
                Next
                Panel.FoldingPanelItems.SetLayout("ExampleFolding")
            Case "tiles"
                Dim Editor As New MetroTreeItemsEditor With {.Dock = DockStyle.Fill, .IsMultiLevel = True}
                Host.Controls.Add(Editor)
                Editor.Fill()
                Editor.SetData(New cc.NorlaRix.Data.Dir(IO.Directory.GetCurrentDirectory).TreeItem)
                AddHandler Editor.AfterItemClick, Sub(s, e) Console.WriteLine("tile: " & e.Item.TreeItem.Text)
            Case "grid"
                Dim Table As New DataTable
                Table.Columns.Add("Name")
                Table.Columns.Add("City")
                Table.Rows.Add("a", "Rome")
                Table.Rows.Add("b", "Milan")
                Dim Editor As New MetroGridEditor With {.Dock = DockStyle.Fill, .IsEditable = True}
                Host.Controls.Add(Editor)
                Editor.Fill()
                Editor.SetData(Table)
                AddHandler Editor.AfterEditItem, Sub(s, e) Console.WriteLine("edit: " & e.DataRow("Name").ToString)
                ' the host's part of Delete: the row goes from the table, and so from the grid
                AddHandler Editor.AfterDeleteItem, Sub(s, e)
                                                       Console.WriteLine("delete: " & e.DataRow("Name").ToString)
                                                       e.DataRow.Delete()
                                                   End Sub
            Case "keyboard"
                ' the touch keyboard looks for the program's form (009's Form)
                Host = New cc.NorlaRix.Control.Form With {.Size = New Drawing.Size(900, 500), .Text = "010 keyboard"}
                Dim Field As New TextBox With {.Location = New Drawing.Point(10, 10)}
                Dim NextField As New TextBox With {.Location = New Drawing.Point(300, 10)}
                Host.Controls.AddRange({NextField, Field})
                Dim Pad As New MetroKeyboardArgs(Field, Field, MetroKeyboardTypes.Numeric) With {.NextFocusControl = NextField, .Alignment = MetroKeyboardAlignments.Bottom}
                AddHandler Pad.AfterEnterKey, Sub(s, e) Console.WriteLine("number: " & Field.Text)
                Dim Keys As New MetroKeyboardArgs(NextField, NextField, MetroKeyboardTypes.Text) With {.NextFocusControl = Field, .Alignment = MetroKeyboardAlignments.Bottom}
                AddHandler Keys.AfterEnterKey, Sub(s, e) Console.WriteLine("text: " & NextField.Text)
            Case "metroform"
                Dim F As New MetroForm With {.FormBorderStyle = FormBorderStyle.Sizable, .Text = "010 metro form (keeps its bounds)"}
                F.LayoutName = "ExampleMetroForm"
                Host = F
            Case "pieces"
                Dim Button As New DCButtonX With {.Location = New Drawing.Point(10, 10), .Size = New Drawing.Size(100, 32), .Text = "Save", .ImagePredefined = DCButtonX.PredefinedImages.Save24i, .StyleType = DCButtonX.StyleTypes.Microsoft}
                Dim Gender As New GenderSelector With {.Location = New Drawing.Point(130, 10)}
                Gender.Fill()
                Dim Title As New TitleField With {.Location = New Drawing.Point(10, 60), .Size = New Drawing.Size(300, 24), .Text = "Title"}
                Dim Label As New LabelControl With {.Location = New Drawing.Point(10, 100), .Value = "Label"}
                Host.Controls.AddRange({Button, Gender, Title, Label})
            Case Else
                Console.WriteLine("unknown dccontrols name: " & Args(0))
                Return 1
        End Select
        If Seconds > 0 Then
            Dim Timer As New Timer With {.Interval = Seconds * 1000}
            AddHandler Timer.Tick, Sub() Host.Close()
            Timer.Start()
        End If
        Application.Run(Host)
        Return 0
    End Function

    ''' <summary>Shows a dialog; with seconds it closes by itself as if cancelled.</summary>
    Function ShowDialog(F As System.Windows.Forms.Form, Seconds As Integer) As Boolean
        If Seconds > 0 Then CloseLater(Seconds)
        Return F.ShowDialog() = DialogResult.OK
    End Function

    Sub CloseLater(Seconds As Integer)
        Dim Timer As New Timer With {.Interval = Seconds * 1000}
        AddHandler Timer.Tick, Sub()
                                   Timer.Stop()
                                   For Each F In Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList
                                       F.Close()
                                   Next
                               End Sub
        Timer.Start()
    End Sub

End Module

''' <summary>The host's work behind the progress dialog: counts to WorkArgs in steps.</summary>
Class ExampleWork
    Implements IProgressionWork
    Public Progression As New cc.NorlaRix.Execution.Progression
    Public Steps As Integer
    Public Sub Run(WorkArgs As Object) Implements IProgressionWork.Run
        For i = 1 To CInt(WorkArgs)
            If Not Progression.DoState(i, CInt(WorkArgs)) Then Exit For
            Steps = i
            Threading.Thread.Sleep(40)
        Next
    End Sub
End Class

''' <summary>The host's ribbon page of the menu model.</summary>
Public Class ExampleRibbonTab
    Implements Bar.Ribbon.IRibbonTabItem
    ReadOnly mBars As Bar.Ribbon.RibbonBars
    Public Sub New(Name As String)
        Me.Name = Name
        mBars = New Bar.Ribbon.RibbonBars(Me)
    End Sub
    Public ReadOnly Property Name As String Implements Bar.IMenu.Name
    Public Property Checked As Boolean Implements Bar.IMenu.Checked
    Public Property BoundItem As Object Implements Bar.IMenu.BoundItem
    Public ReadOnly Property Bars As Bar.MenuBars Implements Bar.IMenu.Bars
        Get
            Return mBars
        End Get
    End Property
    Public ReadOnly Property RibbonBars As Bar.Ribbon.RibbonBars Implements Bar.Ribbon.IRibbonTabItem.RibbonBars
        Get
            Return mBars
        End Get
    End Property
End Class
