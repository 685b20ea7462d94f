Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Scheduler
''' <summary>
''' One task: its fields on the left, the Daily, Weekly and Monthly sub-boxes that SchedulerTask
''' reads on the right, and for a backup task its folders (DirEditor on "BackupDirs"). OK writes the
''' values into the box; the caller adds and saves it.
''' </summary>
Friend Class TaskDialog
    Inherits System.Windows.Forms.Form

    Private Box As DataBox
    Private Fields As New Dictionary(Of String, System.Windows.Forms.Control)
    Private Dirs As New DirEditor

    Public Function Fill(ByVal Master As SchedulingMaster, ByVal Box As DataBox) As DialogResult
        Dim Tops As Integer() = {12, 12}
        Dim a As System.Windows.Forms.Control
        Dim Col As Integer

        Me.Box = Box
        Text = SchedulingMaster.Texts.Language("Tasks").Get("Task", "Task")
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        For Each Key As String In New String() {"Type", "Text", "Description", "EmailsTo", "File", "Args", "Dir", "StartTime", "Active", "Group", "UserId", "Password", "Domain", "AppClose", "Execution", _
                                                "Daily\StartDate", "Daily\Days", "Daily\Every", "Daily\RepeatMins", "Weekly\Days", "Weekly\Every", "Monthly\Months", "Monthly\On", "Monthly\Day", "Monthly\Week", "Monthly\Every"}
            Select Case Key
                Case "Type", "Execution", "Daily\Days"
                    a = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
                    CType(a, ComboBox).Items.AddRange(If(Key = "Type", [Enum].GetNames(GetType(TaskTypes)), If(Key = "Execution", New String() {"Daily", "Weekly", "Monthly"}, New String() {"", "Every", "Workdays"})))
                    If Key = "Type" Then CType(a, ComboBox).SelectedIndex = Box.IntegerValue(Key) Else a.Text = Value(Key)
                Case "StartTime", "Daily\StartDate"
                    a = New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm"}
                    If Sub_(Key).DateValue(Name_(Key)) <> Nothing Then CType(a, DateTimePicker).Value = Sub_(Key).DateValue(Name_(Key))
                Case "Active"
                    a = New CheckBox With {.Checked = Box.BooleanValue(Key)}
                Case "Password"
                    a = New TextBox With {.UseSystemPasswordChar = True, .Text = Box.CryptedValue(Key, TasksEditor.CryptKey)}
                Case Else
                    a = New TextBox With {.Text = Value(Key)}
            End Select
            Col = If(Key.Contains("\"), 1, 0)
            Controls.Add(New Label With {.Text = SchedulingMaster.Texts.Language("Task").Get(Key, Key), .Left = 12 + Col * 390, .Top = Tops(Col) + 3, .Width = 110})
            a.Name = Key : a.Left = 126 + Col * 390 : a.Top = Tops(Col) : a.Width = 250
            Fields(Key) = a
            Controls.Add(a)
            Tops(Col) += 28
        Next
        Dirs.Left = 402 : Dirs.Top = Tops(1) + 8 : Dirs.Width = 376
        Controls.Add(Dirs)
        Dirs.Fill(Master, Box.Box("BackupDirs"))
        AddHandler CType(Fields("Type"), ComboBox).SelectedIndexChanged, Sub() Dirs.Visible = Fields("Type").Text = TaskTypes.Backup.ToString
        Dirs.Visible = Fields("Type").Text = TaskTypes.Backup.ToString
        Dim bOk As New Button With {.Text = "OK", .DialogResult = Windows.Forms.DialogResult.OK, .Left = 622, .Top = Tops(0) + 8}
        Dim bCancel As New Button With {.Text = "Cancel", .DialogResult = Windows.Forms.DialogResult.Cancel, .Left = 703, .Top = Tops(0) + 8}
        Controls.Add(bOk) : Controls.Add(bCancel)
        AcceptButton = bOk : CancelButton = bCancel
        ClientSize = New Size(790, Tops(0) + 44)
        Fill = ShowDialog()
        If Fill = Windows.Forms.DialogResult.OK Then
            For Each Key As String In Fields.Keys
                a = Fields(Key)
                Select Case Key
                    Case "Type" : Box.IntegerValue(Key) = CType(a, ComboBox).SelectedIndex
                    Case "StartTime", "Daily\StartDate" : Sub_(Key).DateValue(Name_(Key)) = CType(a, DateTimePicker).Value
                    Case "Active" : Box.BooleanValue(Key) = CType(a, CheckBox).Checked
                    Case "Password" : Box.CryptedValue(Key, TasksEditor.CryptKey) = a.Text
                    Case Else : Sub_(Key).TextValue(Name_(Key)) = a.Text
                End Select
            Next
        End If
    End Function

    ''' <summary>
    ''' "Daily\Every" is the value Every of the sub-box Daily; a key without "\" lies in the task box.
    ''' </summary>
    Private Function Sub_(ByVal Key As String) As DataBox
        If Key.Contains("\") Then Return Box.Box(Key.Split("\"c)(0)) Else Return Box
    End Function

    Private Function Name_(ByVal Key As String) As String
        Return Key.Substring(Key.IndexOf("\") + 1)
    End Function

    Private Function Value(ByVal Key As String) As String
        Return Sub_(Key).TextValue(Name_(Key))
    End Function
End Class
End Namespace
