Imports System.CodeDom.Compiler
Imports System.Drawing
Imports System.Drawing.Printing
Imports cc
Imports cc.NorlaRix.Class.Dynamic
Imports cc.NorlaRix.Execution
Imports cc.NorlaRix.Text.Texts

''' <summary>013: its screens (messages, confirmation, languages, texts, plug-ins, progress) and the
''' jobs beside them (idle jobs, self-update, evaluation, VB6 printing, windows and screenshots).</summary>
<Collection("Windows")>
Public Class Core013ScreensTests

    Shared ReadOnly BinDir As String = AppDomain.CurrentDomain.BaseDirectory

    Shared Sub New()
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixTests"
    End Sub

    Shared Function Find(Of T As System.Windows.Forms.Control)(Parent As System.Windows.Forms.Control, Name As String) As T
        Return CType(Parent.Controls.Find(Name, True).Single, T)
    End Function

    Shared Sub WithLanguage(Language As World.LanguageIds, Action As Action)
        Dim Before = cc.NorlaRix.Application.LanguageId
        cc.NorlaRix.Application.LanguageId = Language
        Try
            Action()
        Finally
            cc.NorlaRix.Application.LanguageId = Before
        End Try
    End Sub

    <Fact>
    Sub MsgShowsTheBoxAndReturnsTheAnswer()
        Dim Events As New List(Of String)
        Dim Before = Sub(s As Object, e As cc.NorlaRix.MsgBeforeEventArgs) Events.Add("before " & e.Title & ": " & e.Text)
        Dim After = Sub(s As Object, e As cc.NorlaRix.MsgEventArgs) Events.Add("after " & e.Title)
        AddHandler cc.My.SystemMaster.Events.BeforeMsg, Before
        AddHandler cc.My.SystemMaster.Events.AfterMsg, After
        Try
            Dim Answer As MsgBoxResult
            Dim Boxes = AnswerDialogs(Sub() Answer = [Do].Msg("Save the file?", MsgBoxStyle.YesNo, "Editor"), DialogResult.No)
            Assert.Equal({"Editor"}, Boxes)
            Assert.Equal(MsgBoxResult.No, Answer)
            Assert.Equal({"before Editor: Save the file?", "after Editor"}, Events)
        Finally
            RemoveHandler cc.My.SystemMaster.Events.BeforeMsg, Before
            RemoveHandler cc.My.SystemMaster.Events.AfterMsg, After
        End Try
    End Sub

    ''' <summary>A handler that cancels: no box, no after event, and 0, which is no button.</summary>
    <Fact>
    Sub MsgCancelledBeforeShowsNothing()
        Dim Afters As Integer
        Dim Before = Sub(s As Object, e As cc.NorlaRix.MsgBeforeEventArgs) e.Cancel = True
        Dim After = Sub(s As Object, e As cc.NorlaRix.MsgEventArgs) Afters += 1
        AddHandler cc.My.SystemMaster.Events.BeforeMsg, Before
        AddHandler cc.My.SystemMaster.Events.AfterMsg, After
        Try
            Dim Answer As MsgBoxResult = MsgBoxResult.Ok
            Assert.Empty(AnswerDialogs(Sub() Answer = [Do].Msg("Hidden", "a.txt")))
            Assert.Equal(0, CInt(Answer))
            Assert.Equal(0, Afters)
        Finally
            RemoveHandler cc.My.SystemMaster.Events.BeforeMsg, Before
            RemoveHandler cc.My.SystemMaster.Events.AfterMsg, After
        End Try
    End Sub

    <Fact>
    Sub ConfirmNeedsTheShownCode()
        Dim Confirmed As Boolean = True
        Dim Boxes = WorkDialog(Sub() Confirmed = [Do].Confirm("Delete everything?", "AB12"),
                               Sub(F)
                                   Assert.Equal("AB12", Find(Of TextBox)(F, "txRequest").Text)
                                   Assert.Equal("Delete everything?", Find(Of Label)(F, "lbDescription").Text)
                                   Find(Of TextBox)(F, "txCode").Text = "AB13"
                                   Assert.False(Find(Of Button)(F, "bOk").Enabled)
                                   Find(Of Button)(F, "bOk").PerformClick()
                                   Find(Of Button)(F, "bCancel").PerformClick()
                               End Sub)
        Assert.Single(Boxes)
        Assert.False(Confirmed)

        Boxes = WorkDialog(Sub() Confirmed = [Do].Confirm("Delete everything?", "AB12"),
                           Sub(F)
                               Find(Of TextBox)(F, "txCode").Text = "ab12"
                               Find(Of Button)(F, "bOk").PerformClick()
                           End Sub)
        Assert.True(Confirmed)
    End Sub

    <Fact>
    Sub LanguageDialogChoosesTheApplicationLanguage()
        WithLanguage(World.LanguageIds.German,
                     Sub()
                         Dim Chosen As World.LanguageIds
                         Dim Boxes = WorkDialog(Sub() Chosen = World.LanguageMaster.SelectLanguage(),
                                                Sub(F)
                                                    Assert.True(Find(Of RadioButton)(F, "RadioButton1").Checked)
                                                    Find(Of RadioButton)(F, "RadioButton2").Checked = True
                                                    Find(Of Button)(F, "OK_Button").PerformClick()
                                                End Sub)
                         ' The dialog, then the note that the program must start again.
                         Assert.Equal({"Sprache", "Sprache"}, Boxes)
                         Assert.Equal(World.LanguageIds.Italian, Chosen)
                         Assert.Equal(World.LanguageIds.Italian, cc.NorlaRix.Application.LanguageId)
                         Assert.Equal("it", [To].Language("de", "it", "en"))
                     End Sub)
    End Sub

    <Fact>
    Sub LanguageEditorChoosesTheApplicationLanguage()
        WithLanguage(World.LanguageIds.Italian,
                     Sub()
                         Using Host As New Form, Editor As New World.LanguageEditor
                             Host.Controls.Add(Editor)
                             Host.Show()
                             Editor.Fill()
                             Assert.True(Editor.rdIT.Checked)
                             Dim Changes As Integer
                             AddHandler Editor.AfterValueChanged, Sub(s, e) Changes += 1
                             Editor.rdEN.PerformClick()
                             Assert.Equal(World.LanguageIds.English, Editor.SelectedLanguage)
                             Assert.Equal(2, Changes)
                             Editor.SetApplicationLanguage()
                             Assert.Equal("en", [To].Language("de", "it", "en"))
                             Assert.Single(AnswerDialogs(Sub() Editor.DoRestartMessage()))
                         End Using
                     End Sub)
    End Sub

    ''' <summary>What a new consumer of that assembly reads, as a program at its next start.</summary>
    Shared Function ReadTitle(Name As String) As String
        Dim Consumer As New TextConsumer(Name)
        Return Consumer("Main").Get("Title")
    End Function

    <Fact>
    Sub TextsAreListedEditedAndReadBack()
        Dim Name = "NrxScreens" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim TextFile = Path.Combine(BinDir, Name & ".Texts")
        Try
            Dim Writer As New TextConsumer(Name) With {.DefaultLanguage = "DE"}
            Writer.Provider.Language(Name, "Main", "DE").Add(TextUsages.Label, "Title", "Titel")
            Writer.Provider.Language(Name, "Main", "EN").Add(TextUsages.Label, "Title", "Title")
            Writer.Provider.Save()
            Assert.True(System.IO.File.Exists(TextFile))

            Using List As New TextsForm
                Dim Nodes As New List(Of String)
                Dim Result As DialogResult
                WorkDialog(Sub() Result = List.Fill(),
                           Sub(F)
                               Dim Tree = Find(Of TreeView)(F, "TreeView1")
                               Dim FileNode = Tree.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = Name & ".Texts")
                               Dim Walk As Action(Of TreeNode) = Sub(N)
                                                                    Nodes.Add(N.Text)
                                                                    For Each C As TreeNode In N.Nodes : Walk(C) : Next
                                                                End Sub
                               Walk(FileNode)
                               Find(Of Button)(F, "OK_Button").PerformClick()
                           End Sub)
                Assert.Equal(DialogResult.OK, Result)
                Assert.Contains("Title: Titel", Nodes)
                Assert.Contains("Title: Title", Nodes)
            End Using

            Using Edit As New TextsFormEdit
                WorkDialog(Sub() Edit.Fill(New TextConsumer(Name), "Main", "Title"),
                           Sub(F)
                               Assert.Equal("Titel", Find(Of TextBox)(F, "TextBox1").Text)
                               Assert.Equal("", Find(Of TextBox)(F, "TextBox3").Text)
                               Assert.Equal("Title", Find(Of TextBox)(F, "TextBox5").Text)
                               Find(Of TextBox)(F, "TextBox2").Text = "Mein Titel"
                               Find(Of Button)(F, "Button2").PerformClick()
                               Find(Of Button)(F, "OK_Button").PerformClick()
                           End Sub)
            End Using
            WithLanguage(World.LanguageIds.German, Sub() Assert.Equal("Mein Titel", ReadTitle(Name)))
            WithLanguage(World.LanguageIds.English, Sub() Assert.Equal("Title", ReadTitle(Name)))

            ' Reset gives the original text back.
            Using Edit As New TextsFormEdit
                WorkDialog(Sub() Edit.Fill(New TextConsumer(Name), "Main", "Title"),
                           Sub(F)
                               Assert.Equal("Mein Titel", Find(Of TextBox)(F, "TextBox2").Text)
                               Find(Of Button)(F, "Button1").PerformClick()
                               Find(Of Button)(F, "Button2").PerformClick()
                               Find(Of Button)(F, "OK_Button").PerformClick()
                           End Sub)
            End Using
            WithLanguage(World.LanguageIds.German, Sub() Assert.Equal("Titel", ReadTitle(Name)))
            Assert.Equal("DE", New TextConsumer(Name).Provider.DefaultLanguage)
        Finally
            System.IO.File.Delete(TextFile)
        End Try
    End Sub

    ''' <summary>A plug-in DLL in BinDir\DynamicClasses, compiled with 013's own VB code provider.</summary>
    Shared Function NewPlugin() As String
        Dim Dir = Path.Combine(BinDir, "DynamicClasses")
        Directory.CreateDirectory(Dir)
        Dim Dll = Path.Combine(Dir, "Hello.Plugin.dll")
        Dim Options As New CompilerParameters With {.OutputAssembly = Dll, .GenerateInMemory = False}
        Options.ReferencedAssemblies.AddRange({"System.dll", "System.Drawing.dll", GetType(IDynamicClass).Assembly.Location})
        Dim Source = "Imports cc.NorlaRix.Class.Dynamic
Namespace Hello
    Public Class Greeter
        Implements IDynamicClass
        Public Sub Fill() Implements IDynamicClass.Fill
        End Sub
        Public Sub Quit() Implements IDynamicClass.Quit
        End Sub
        Public ReadOnly Property Name As String Implements IDynamicClass.Name
            Get
                Return ""Greeter""
            End Get
        End Property
        Public ReadOnly Property Text As String Implements IDynamicClass.Text
            Get
                Return ""Greeter plug-in""
            End Get
        End Property
        Public ReadOnly Property Description As String Implements IDynamicClass.Description
            Get
                Return ""Says hello""
            End Get
        End Property
        Public ReadOnly Property CompanyName As String Implements IDynamicClass.CompanyName
            Get
                Return ""Tests""
            End Get
        End Property
        Public ReadOnly Property [Class] As Object Implements IDynamicClass.Class
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Icon As System.Drawing.Icon Implements IDynamicClass.Icon
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property HasSettings As Boolean Implements IDynamicClass.HasSettings
            Get
                Return False
            End Get
        End Property
        Public Sub EditSettings() Implements IDynamicClass.EditSettings
        End Sub
        Public Function Hello(Who As String) As String
            Return ""Hello "" & Who
        End Function
    End Class
End Namespace"
        Dim Results = New cc.NorlaRix.Numeric.VBCodeProvider().CompileAssemblyFromSource(Options, Source)
        Assert.False(Results.Errors.HasErrors, String.Join(vbLf, Results.Errors.Cast(Of CompilerError).Select(Function(E) E.ErrorText)))
        Return Dll
    End Function

    Shared Sub RemovePlugins()
        For Each Name In {"DynamicClasses", "DynamicComponents"}
            If Directory.Exists(Path.Combine(BinDir, Name)) Then Directory.Delete(Path.Combine(BinDir, Name), True)
        Next
    End Sub

    <Fact>
    Sub LoaderFindsThePluginByInterfaceAndByName()
        Try
            NewPlugin()
            Dim Loader As New DynamicClassLoader
            Dim ByInterface As IDynamicClass = Loader.CreateInstance("Hello*.dll", GetType(IDynamicClass), Nothing)
            Assert.Equal("Greeter", ByInterface.Name)
            Assert.Equal("Hello World", ByInterface.Class.Hello("World"))
            Dim ByName As IDynamicClass = Loader.CreateInstance("*.dll", "Hello.Greeter", Nothing)
            Assert.Equal("Greeter plug-in", ByName.Text)
            Assert.Null(Loader.CreateInstance("*.dll", "Hello.Nobody", Nothing))
        Finally
            RemovePlugins()
        End Try
    End Sub

    <Fact>
    Sub PluginsAreListedRemovedAndAdded()
        Try
            Dim Dll = NewPlugin()
            Using Form As New DynamicClassesForm
                Form.Fill()
                Form.SetData(GetType(IDynamicClass), Nothing)
                Form.Show()
                Dim List = Form.DynamicClassesEditor.ListView
                Assert.Equal({"Greeter plug-in"}, List.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
                Assert.Equal("Says hello", List.Items(0).SubItems(2).Text)

                List.Items(0).Selected = True
                Find(Of Button)(Form, "bDelete").PerformClick()
                Assert.Empty(List.Items)

                WorkDialog(Sub() Find(Of Button)(Form, "bAdd").PerformClick(),
                           Sub(F)
                               F.Controls.OfType(Of ComboBox).Single(Function(C) C.Text = "*.dll").Text = Dll
                               F.Controls.OfType(Of Button).Single(Function(B) B.Text = "Open").PerformClick()
                           End Sub)
                Assert.Equal({"Greeter plug-in"}, List.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
                Assert.True(List.Items(0).Checked)
                Dim Saved = Form.GetData
                Assert.Equal("Greeter", Saved.Single.Name)
                Assert.Equal("Greeter", Form.CheckedClass.Name)
            End Using
        Finally
            RemovePlugins()
        End Try
    End Sub

    <Fact>
    Sub ProgressionShowsTheWorkAndCancelStopsIt()
        Using Form As New Form With {.Text = "Work"}
            Dim Info As New Label With {.Top = 10, .Visible = False}
            Dim Bar As New ProgressBar With {.Top = 40, .Visible = False}
            Dim Cancel As New Button With {.Top = 70, .Text = "Cancel", .Visible = False}
            Form.Controls.AddRange({Info, Bar, Cancel})
            Form.Show()
            Dim Work As New Progression
            Work.Bind(Info, Bar, Cancel)
            Work.Maximum = 100
            Dim Done As Integer
            For i = 1 To 100
                Work.DoText("Step " & i)
                If i = 1 Then
                    Assert.True(Info.Visible AndAlso Bar.Visible AndAlso Cancel.Visible)
                    Assert.Equal("Step 1", Info.Text)
                End If
                ' The user's click comes in while the work runs.
                If i = 20 Then Form.BeginInvoke(Sub() Cancel.PerformClick())
                If Not Work.DoState() Then Exit For
                Done = i
                Threading.Thread.Sleep(5)
            Next
            Assert.InRange(Done, 20, 99)
            Assert.True(Work.IsBreak)
            Assert.False(Cancel.Enabled)
            Assert.Equal(100, Bar.Maximum)
            Assert.Equal(Done + 1, Bar.Value)
            Work.Quit()
            Assert.False(Info.Visible)
            Assert.True(Cancel.Enabled)
            Assert.True(Work.IsBreak)
        End Using
    End Sub

    Class IdleJob
        Implements IIdleJob
        Public Form As Form
        Public Ran As Integer
        Sub Fill() Implements IIdleJob.Fill
            Ran += 1
            Form.Close()
        End Sub
        ReadOnly Property WaitIdleSeconds As Integer Implements IIdleJob.WaitIdleSeconds
            Get
                Return 1
            End Get
        End Property
    End Class

    <Fact>
    Sub IdleJobRunsWhenTheApplicationIsIdle()
        Using Form As New Form With {.Text = "Idle"}
            Dim Job As New IdleJob With {.Form = Form}
            Dim Master As New IdleJobMaster
            Master.Add(Job)
            Assert.Same(Job, Master.NextExecutionJob)
            Dim Watch = Stopwatch.StartNew
            Dim Limit As New Timer With {.Interval = 15000}
            AddHandler Limit.Tick, Sub() Form.Close()
            Limit.Start()
            Form.ShowDialog()
            Limit.Dispose()
            Assert.Equal(1, Job.Ran)
            Assert.InRange(Watch.Elapsed.TotalSeconds, 1, 14)
            Assert.Null(Master.NextExecutionJob)
            Assert.Empty(Master.IdleJobs)
        End Using
    End Sub

    ''' <summary>The installer of the update folder, or without one there BinDir's own, which stays whole.</summary>
    <Theory, InlineData(True), InlineData(False)>
    Sub UpdateStartsTheInstallerWhichCopiesAndRestarts(InstallerInUpdateFolder As Boolean)
        Dim Bin = NewTempDir("update")
        Dim Upd = Path.Combine(Bin, "Update")
        Directory.CreateDirectory(Upd)
        System.IO.File.WriteAllText(Path.Combine(Bin, "Data.txt"), "old")
        System.IO.File.WriteAllText(Path.Combine(Upd, "Data.txt"), "new version")
        Dim Info As New cc.NorlaRix.Data.DataBox("Update", Path.Combine(Upd, "Update Info.Xml"))
        Info.Value("DownloadState") = "Complete"
        Info.SaveToFile()
        System.IO.File.Copy(Path.Combine(BinDir, "NorlaRix.Installer.exe"), Path.Combine(If(InstallerInUpdateFolder, Upd, Bin), "NorlaRix.Installer.exe"))
        ' The program that is started again writes down that it ran.
        Dim Program = Path.Combine(Bin, "Prog.exe")
        System.IO.File.WriteAllText(Program, "#!/bin/sh" & vbLf & "echo started > """ & Path.Combine(Bin, "started.txt") & """" & vbLf)
        Process.Start("chmod", "+x """ & Program & """").WaitForExit()
        Try
            cc.NorlaRix.Update.Installer.BinDir = New cc.NorlaRix.Data.Dir(Bin)
            Assert.True(cc.NorlaRix.Update.Installer.CheckForUpdate(cc.NorlaRix.Update.InstallMode.PrivateUpdateDir, Nothing, "Prog.exe", "", Bin))
            Dim Limit = Now.AddSeconds(30)
            Do Until System.IO.File.Exists(Path.Combine(Bin, "started.txt")) OrElse Now > Limit
                Threading.Thread.Sleep(100)
            Loop
            Assert.True(System.IO.File.Exists(Path.Combine(Bin, "started.txt")))
            Assert.Equal("new version", System.IO.File.ReadAllText(Path.Combine(Bin, "Data.txt")))
            Assert.Equal(New FileInfo(Path.Combine(BinDir, "NorlaRix.Installer.exe")).Length, New FileInfo(Path.Combine(Bin, "NorlaRix.Installer.exe")).Length)
            Assert.Contains(System.IO.File.ReadAllLines(Path.Combine(Bin, "NorlaRix.Installer.Log")), Function(L) L.StartsWith("Installed") AndAlso L.EndsWith("Data.txt"))
            ' Now the folders are the same: nothing more to install.
            Assert.False(cc.NorlaRix.Update.Installer.CheckForUpdate(cc.NorlaRix.Update.InstallMode.PrivateUpdateDir, Nothing, "Prog.exe", "", Bin))
        Finally
            cc.NorlaRix.Update.Installer.BinDir = Nothing
        End Try
    End Sub

    <Fact>
    Sub EvaluatorComputesAnExpression()
        Dim Sum As New cc.NorlaRix.Numeric.Evaluator("1 + 2 * Sqrt(16)")
        Assert.Equal(9.0, Sum.Evaluate)
        Dim Wrong = Assert.Throws(Of Exception)(Function() New cc.NorlaRix.Numeric.Evaluator("1 +* 2"))
        Assert.StartsWith("Error Compiling Expression", Wrong.Message)
        Assert.False(New cc.NorlaRix.Numeric.Evaluator().Compile("2 )"))
    End Sub

    <Fact>
    Sub VB6PrintingPutsThePagesOnThePrinter()
        Dim Printer = cc.NorlaRix.VB6.VB6.Printer()
        Printer.Document.PrintController = New PreviewPrintController
        cc.NorlaRix.VB6.VB6.SetPrinter()
        cc.NorlaRix.VB6.VB6.CurrentX = 20
        cc.NorlaRix.VB6.VB6.CurrentY = 20
        cc.NorlaRix.VB6.VB6.Print("Invoice")
        Assert.Equal(0, cc.NorlaRix.VB6.VB6.CurrentX)
        Assert.InRange(cc.NorlaRix.VB6.VB6.CurrentY, 23, 30)
        Dim Width = cc.NorlaRix.VB6.VB6.TextWidth("Invoice")
        Assert.InRange(Width, 10, 30)
        cc.NorlaRix.VB6.VB6.P("Total", 150, 40, "BR", 12)
        Assert.Equal(150, cc.NorlaRix.VB6.VB6.CurrentX)
        Assert.InRange(cc.NorlaRix.VB6.VB6.X, 130, 145)
        cc.NorlaRix.VB6.VB6.pLine(20, 50, 150, 50, 0, "")
        cc.NorlaRix.VB6.VB6.PrintTextBlock("A longer text that is wrapped into the block", 40, 20, 60, "", 10, True, 2, 2, &HC0C0C0)
        Assert.InRange(cc.NorlaRix.VB6.VB6.CurrentY, 70, 100)
        Printer.NewPage()
        cc.NorlaRix.VB6.VB6.Print("Page 2")
        Printer.EndDoc()

        Dim Pages = CType(Printer.Document.PrintController, PreviewPrintController).GetPreviewPageInfo
        Assert.Equal(2, Pages.Length)
        Using Page As New Bitmap(Pages(0).Image)
            Dim Dark = 0
            For X = 0 To Page.Width - 1 Step 2
                For Y = 0 To Page.Height - 1 Step 2
                    If Page.GetPixel(X, Y).GetBrightness < 0.5 Then Dark += 1
                Next
            Next
            Assert.InRange(Dark, 50, Page.Width * Page.Height \ 8)
        End Using
    End Sub

    <Fact>
    Sub WindowListAndScreenshotOfOwnForms()
        Using Form As New Form With {.Text = "Window list", .StartPosition = FormStartPosition.Manual, .Location = New Point(40, 40)}
            Dim Red As New Panel With {.BackColor = Color.Red, .Size = New Size(60, 40), .Location = New Point(10, 10)}
            Form.Controls.Add(Red)
            Form.Show()
            Form.Activate()
            For i = 1 To 20 : Application.DoEvents() : Threading.Thread.Sleep(20) : Next

            Dim Windows As New WindowInfos
            Assert.True(Windows.GetWindows())
            Dim Mine = Windows.Single(Function(W) W.Text = "Window list")
            Assert.Equal(Form.Handle.ToInt32, Mine.Hwnd)
            Assert.Equal(Form.Handle, Mine.Win32Window.Handle)
            Assert.Equal("Window list", New WindowInfos().GetTopLevelWindowInfo.Text)

            Using Shot = cc.NorlaRix.Graphic.Imaging.GetScreenShotOf(Red)
                Assert.Equal(New Size(60, 40), Shot.Size)
                Assert.Equal(Color.Red.ToArgb, Shot.GetPixel(30, 20).ToArgb)
            End Using
        End Using
    End Sub

End Class
