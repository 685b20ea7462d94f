Imports cc.NorlaRix.Control

''' <summary>
''' 014: the word and mail-text editors. Input: editor [file.rtf|file.txt] (the word editor dialog
''' on a file, saved by its save button, or on an empty value), simple [text] (the simple editor
''' dialog), field (the simple editor as a field of a window; its change events are printed),
''' mailtexts &lt;file.xml&gt; (the default mail texts, each change saved into the file). Prints what
''' the dialog gives back.
''' </summary>
Module Word014Example

    Function Run(Args As String()) As Integer
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixExamples"
        Select Case If(Args.Length > 0, Args(0).ToLowerInvariant, "")
            Case "editor"
                Dim Form As New WordEditorForm
                Form.Fill()
                If Args.Length > 1 Then
                    Dim File As New cc.NorlaRix.Data.File(IO.Path.GetFullPath(Args(1)))
                    Form.SetData(File, Form.Context.Formats.GetStreamType(File))
                End If
                Console.WriteLine(Form.ShowDialog())
                Console.WriteLine(Form.TxtValue)
                Form.Quit()
            Case "simple"
                Dim Form As New SimpleWordEditorForm
                Form.Fill()
                Form.TxtValue = If(Args.Length > 1, String.Join(" ", Args.Skip(1)), "")
                Console.WriteLine(Form.ShowDialog())
                Console.WriteLine(Form.TxtValue)
                Form.Quit()
            Case "field"
                Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(800, 500), .Text = "014 SimpleWordControl"}
                Dim Field As New SimpleWordControl With {.Dock = DockStyle.Fill}
                Host.Controls.Add(Field)
                Field.Fill()
                AddHandler Field.AfterChange, Sub(s, e) Console.WriteLine("changed: " & e.IsChanged)
                AddHandler Host.FormClosing, Sub() Console.WriteLine(Field.SimpleWordEditor.TxtValue)
                Application.Run(Host)
            Case "mailtexts"
                If Args.Length < 2 Then Exit Select
                Dim Texts As New FileMailDefaultTexts(IO.Path.GetFullPath(Args(1)))
                Texts.Edit.EditDefaultTexts()
                For Each Text As cc.NorlaRix.Net.MailDefaultText In Texts
                    Console.WriteLine(Text.Text)
                Next
            Case Else
                Console.WriteLine("usage: word editor [file] | simple [text] | field | mailtexts <file.xml>")
                Return 1
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' The host's part: the default mail texts kept in one DataBox file, written whole at each change.
    ''' </summary>
    Class FileMailDefaultTexts
        Inherits cc.NorlaRix.Net.MailDefaultTexts

        ReadOnly FileName As String

        Sub New(FileName As String)
            Me.FileName = FileName
            FromBox(New cc.NorlaRix.Data.DataBox("MailDefaultTexts", FileName))
        End Sub

        Public Overrides Function ToSetting(DefaultText As cc.NorlaRix.Net.MailDefaultText) As Boolean
            Return Save()
        End Function

        Public Overrides Function DeleteFromSetting(DefaultText As cc.NorlaRix.Net.MailDefaultText) As Boolean
            Return Save()
        End Function

        Function Save() As Boolean
            Dim Box As New cc.NorlaRix.Data.DataBox("MailDefaultTexts")
            ToBox(Box)
            Return Box.SaveToFile(FileName)
        End Function
    End Class

End Module
