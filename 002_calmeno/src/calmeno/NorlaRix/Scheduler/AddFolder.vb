Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Backup

Namespace cc.NorlaRix.Scheduler
''' <summary>
''' One folder of a backup task (a child box of its BackupDirs), with the keys BackupMaster reads
''' from it. OK writes the values into the box, the caller saves the file; Cancel changes nothing.
''' </summary>
Friend Class AddFolder
    Inherits System.Windows.Forms.Form

    ' The key BackupMaster.Fill decrypts ZipPW and CryptKey with.
    Private Const BackupKey As String = "CONFIG_CRYPT_KEY"
    Private Fields As New Dictionary(Of String, System.Windows.Forms.Control)

    Public Function Fill(ByVal Master As SchedulingMaster, ByVal Box As DataBox) As DialogResult
        Dim Texts As Text.Texts.Languages = SchedulingMaster.Texts.Language("Task")
        Dim a As System.Windows.Forms.Control
        Dim Top As Integer = 12

        Text = Texts.Get("Dirs")
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        For Each Key As String In New String() {"SourceDir", "DestinationDir", "FilePattern", "IncludeExts", "ExcludeExts", _
                "ExcludeDirNames", "ExcludeDirs", "MaxFileSizeKB", "FromDays", "FileId", "DatePartOfFile", "ZipPW", "CryptKey", "WebService"}
            Controls.Add(New Label With {.Text = Texts.Get(Key), .Left = 12, .Top = Top + 3, .Width = 110})
            Select Case Key
                Case "DatePartOfFile"
                    a = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
                    CType(a, ComboBox).Items.AddRange([Enum].GetNames(GetType(DateParts)))
                    ' An older box holds the number FileDatePart, which counts only while DatePartOfFile is empty.
                    CType(a, ComboBox).SelectedItem = Box.Value(Key, CType(Box.IntegerValue("FileDatePart"), DateParts).ToString)
                Case "ZipPW", "CryptKey"
                    a = New TextBox With {.UseSystemPasswordChar = True, .Text = Box.CryptedValue(Key, BackupKey)}
                Case "ExcludeDirs"
                    ' One folder a line; BackupMaster drops LF and splits the entries at CR.
                    a = New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Height = 60, _
                        .Lines = Box.Value(Key).Replace(vbLf, "").Split(vbCr)}
                Case Else
                    a = New TextBox With {.Text = Box.Value(Key)}
                    If Key.EndsWith("Dir") Then
                        Dim b As New Button With {.Text = "...", .Left = 430, .Top = Top - 1, .Width = 26, .Tag = a}
                        AddHandler b.Click, AddressOf ChooseDir
                        Controls.Add(b)
                    End If
            End Select
            a.Name = Key : a.Left = 126 : a.Top = Top : a.Width = 300
            Fields(Key) = a
            Controls.Add(a)
            Top += a.Height + 6
        Next
        Dim FlagTop As Integer = 12
        For Each Key As String In New String() {"IncludeSubDirs", "ZipFiles", "IncludeZipDirs", "RotateNames", "EncryptFiles", _
                "EncryptContent", "IsUSB", "LogBackup", "CopyToDir", "CopyToWeb"}
            a = New CheckBox With {.Name = Key, .Text = Texts.Get(Key), .Left = 470, .Top = FlagTop, .Width = 180, .Checked = Box.BooleanValue(Key)}
            Fields(Key) = a
            Controls.Add(a)
            FlagTop += 26
        Next
        Dim bOk As New Button With {.Text = "OK", .DialogResult = Windows.Forms.DialogResult.OK, .Left = 490, .Top = Top + 8}
        Dim bCancel As New Button With {.Text = "Cancel", .DialogResult = Windows.Forms.DialogResult.Cancel, .Left = 571, .Top = Top + 8}
        Controls.Add(bOk) : Controls.Add(bCancel)
        AcceptButton = bOk : CancelButton = bCancel
        ClientSize = New Size(660, Top + 44)
        Fill = ShowDialog()
        If Fill = Windows.Forms.DialogResult.OK Then
            For Each Key As String In Fields.Keys
                a = Fields(Key)
                Select Case Key
                    Case "ZipPW", "CryptKey"
                        Box.CryptedValue(Key, BackupKey) = a.Text
                    Case "ExcludeDirs"
                        Box.TextValue(Key) = String.Join(vbCr, CType(a, TextBox).Lines)
                    Case "MaxFileSizeKB", "FromDays"
                        Box.IntegerValue(Key) = Val(a.Text)
                    Case Else
                        If TypeOf a Is CheckBox Then Box.BooleanValue(Key) = CType(a, CheckBox).Checked Else Box.TextValue(Key) = a.Text
                End Select
            Next
        End If
    End Function

    Private Sub ChooseDir(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Field As TextBox = CType(sender, Button).Tag
        Using Dialog As New FolderBrowserDialog With {.SelectedPath = Field.Text}
            If Dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Field.Text = Dialog.SelectedPath
        End Using
    End Sub
End Class
End Namespace
