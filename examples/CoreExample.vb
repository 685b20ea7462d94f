Imports cc
Imports cc.NorlaRix.Class.Dynamic
Imports cc.NorlaRix.Execution

''' <summary>
''' 013: opens a screen of the core library or calls one of its jobs, by the name given first; the
''' rest of the command line is its input. Prints what comes back.
''' </summary>
Module CoreExample

    Const Usage = "usage: Examples core <name> [input...]; names: msg <text> [title], confirm [code], language, languageeditor, " &
                  "texts, textedit <assembly> <component> <id>, plugins, plugin <class name>, progress [steps], idle [seconds], " &
                  "update <exe> [update folder], eval <expression>, print <line>..., windows, screenshot <png file>"

    Function Run(Args As String()) As Integer
        If Args.Length = 0 Then
            Console.WriteLine(Usage)
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixExamples"
        Dim Input = Args.Skip(1).ToArray
        Dim Arg = Function(i As Integer, DefaultValue As String) If(Input.Length > i, Input(i), DefaultValue)
        Select Case Args(0).ToLowerInvariant
            Case "msg"
                Console.WriteLine("answer: " & [Do].Msg(Arg(0, "Hello"), MsgBoxStyle.YesNoCancel, Arg(1, "013")).ToString)
            Case "confirm"
                Console.WriteLine("confirmed: " & [Do].Confirm("Type the code to go on", Arg(0, "")))
            Case "language"
                World.LanguageMaster.SelectLanguage()
                Console.WriteLine("language: " & [To].Language("Deutsch", "Italiano", "English"))
            Case "languageeditor"
                Using Host As New Form With {.Text = "Language", .Size = New Drawing.Size(360, 240)}
                    Dim Editor As New World.LanguageEditor With {.Dock = DockStyle.Fill}
                    Dim Ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                    Host.Controls.AddRange({Editor, Ok})
                    Editor.Fill()
                    If Host.ShowDialog = DialogResult.OK Then
                        Editor.SetApplicationLanguage()
                        Editor.DoRestartMessage()
                    End If
                End Using
                Console.WriteLine("language: " & [To].Language("Deutsch", "Italiano", "English"))
            Case "texts"
                Using Form As New cc.NorlaRix.Text.Texts.TextsForm
                    Console.WriteLine(Form.Fill.ToString)
                End Using
            Case "textedit"
                If Input.Length < 3 Then Console.WriteLine(Usage) : Return 1
                Using Form As New cc.NorlaRix.Text.Texts.TextsFormEdit
                    Form.Fill(New cc.NorlaRix.Text.Texts.TextConsumer(Input(0)), Input(1), Input(2))
                End Using
                Dim Consumer As New cc.NorlaRix.Text.Texts.TextConsumer(Input(0))
                Console.WriteLine("text: " & Consumer(Input(1)).Get(Input(2)))
            Case "plugins"
                For Each Chosen As IDynamicClass In New DynamicClassLoader().SelectDynamicClasses("*.dll", GetType(IDynamicClass))
                    Console.WriteLine("chosen: " & Chosen.Text)
                Next
            Case "plugin"
                Dim Found As IDynamicClass = New DynamicClassLoader().CreateInstance("*.dll", Arg(0, ""), Nothing)
                Console.WriteLine(If(Found Is Nothing, "not found", "loaded: " & Found.Text))
            Case "progress"
                Return Progress(CInt(Arg(0, "200")))
            Case "idle"
                Return Idle(CInt(Arg(0, "2")))
            Case "update"
                If Input.Length < 1 Then Console.WriteLine(Usage) : Return 1
                Dim UpdDir = If(Input.Length > 1, New cc.NorlaRix.Data.Dir(Input(1)), Nothing)
                Console.WriteLine("installer started: " & cc.NorlaRix.Update.Installer.CheckForUpdate(cc.NorlaRix.Update.InstallMode.PrivateUpdateDir, UpdDir, Input(0), "", cc.NorlaRix.Application.BinDir.LongName))
            Case "eval"
                Console.WriteLine(New cc.NorlaRix.Numeric.Evaluator(String.Join(" ", Input)).Evaluate)
            Case "print"
                For Each Line In Input
                    cc.NorlaRix.VB6.VB6.Print(Line)
                Next
                cc.NorlaRix.VB6.VB6.Printer().EndDoc()
                Console.WriteLine("printed on " & cc.NorlaRix.VB6.VB6.Printer().Document.PrinterSettings.PrinterName)
            Case "windows", "screenshot"
                Using Form As New Form With {.Text = "013 window", .Size = New Drawing.Size(320, 200)}
                    Dim Panel As New Panel With {.BackColor = Drawing.Color.SteelBlue, .Bounds = New Drawing.Rectangle(20, 20, 200, 100)}
                    Form.Controls.Add(Panel)
                    Form.Show()
                    For i = 1 To 20 : Application.DoEvents() : Threading.Thread.Sleep(20) : Next
                    If Args(0).ToLowerInvariant = "windows" Then
                        Dim Windows As New WindowInfos
                        Windows.GetWindows()
                        For Each W As WindowInfo In Windows
                            Console.WriteLine(W.Hwnd & " " & W.AppClass & " " & W.Text)
                        Next
                    Else
                        cc.NorlaRix.Graphic.Imaging.GetScreenShotOf(Panel).Save(Arg(0, "screenshot.png"), Drawing.Imaging.ImageFormat.Png)
                        Console.WriteLine("saved " & Arg(0, "screenshot.png"))
                    End If
                End Using
            Case Else
                Console.WriteLine(Usage)
                Return 1
        End Select
        Return 0
    End Function

    ''' <summary>A bar, its text and a cancel button while Steps steps of work run.</summary>
    Function Progress(Steps As Integer) As Integer
        Using Form As New Form With {.Text = "013 progress", .Size = New Drawing.Size(320, 160)}
            Dim Info As New Label With {.Dock = DockStyle.Top}
            Dim Bar As New ProgressBar With {.Dock = DockStyle.Top}
            Dim Cancel As New Button With {.Text = "Cancel", .Dock = DockStyle.Bottom}
            Form.Controls.AddRange({Cancel, Bar, Info})
            Form.Show()
            Dim Work As New Progression
            Work.Bind(Info, Bar, Cancel)
            Work.Maximum = Steps
            For i = 1 To Steps
                Work.DoText("Step " & i & " of " & Steps)
                If Not Work.DoState() Then Exit For
                Threading.Thread.Sleep(20)
            Next
            Console.WriteLine(If(Work.IsBreak, "cancelled at ", "done: ") & Work.Value)
            Work.Quit()
        End Using
        Return 0
    End Function

    Class IdleJob
        Implements IIdleJob
        Public Form As Form
        Public Seconds As Integer
        Sub Fill() Implements IIdleJob.Fill
            Console.WriteLine("idle job ran")
            Form.Close()
        End Sub
        ReadOnly Property WaitIdleSeconds As Integer Implements IIdleJob.WaitIdleSeconds
            Get
                Return Seconds
            End Get
        End Property
    End Class

    ''' <summary>A window whose idle job closes it once nothing has happened for Seconds.</summary>
    Function Idle(Seconds As Integer) As Integer
        Using Form As New Form With {.Text = "013 idle: keep still"}
            Dim Master As New IdleJobMaster
            Master.Add(New IdleJob With {.Form = Form, .Seconds = Seconds})
            Application.Run(Form)
        End Using
        Return 0
    End Function

End Module
