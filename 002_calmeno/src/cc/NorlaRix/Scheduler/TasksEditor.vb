' Hosts the scheduler's task list. Fill loads task records from the SchedulingMaster's data box
' into the list view, and the New, Edit, Delete and Paste handlers change those records and write
' them back to file. Each list row keeps its DataBox in Tag, which is how the edit, start, copy
' and grouping code finds the record behind a row. Start runs the selected task on the UI thread,
' either as a backup through the master's BackupMaster, whose events drive the progress labels and
' read the stop flag, or as an external process that a one-second timer watches until it exits.
' Fill must run before the other handlers, since it creates Master, MainBox and TasksBox and
' builds the context menu.
Option Explicit On


Imports cc.NorlaRix
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Time
Imports cc.NorlaRix.Text
Imports cc.NorlaRix.Backup
Imports cc.NorlaRix.Remoting
Imports cc.NorlaRix.Time.Dates
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Diagnostics

Namespace cc.NorlaRix.Scheduler
Public Class TasksEditor
    Inherits System.Windows.Forms.UserControl

#Region " Init "
    ''' <summary>
    ''' Created anew by each Fill call and passed to the task, settings and backup code.
    ''' </summary>
    Private Master As SchedulingMaster
    Private MainBox As DataBox
    Private TasksBox As DataBox
    ''' <summary>
    ''' Set only at the end of Fill, so the groups toggle does not write the setting before loading
    ''' has finished.
    ''' </summary>
    Private Initialized As Boolean
    Private mShowGroups As Boolean

    Private mTexts As Text.Texts.Languages

    Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie die Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Function Fill() As Boolean
        Return Fill(Nothing)
    End Function

    ''' <summary>
    ''' License keys and BaseDir are set before the licensing startup so that it sees them. A
    ''' BaseDir of Nothing keeps the current directories.
    ''' </summary>
    Public Function Fill(ByVal BaseDir As Data.Dir) As Boolean
        Dim Box2 As DataBox

        Master = New SchedulingMaster
        Backup.Licenser.LicenseKey = "<BACKUP_LICENSE_KEY>"
        Licenser.LicenseKey = "<SCHEDULER_LICENSE_KEY>"
        License.Licenser.LicenseKey = "<LICENSE_KEY>"
        If Not BaseDir Is Nothing Then SchedulingMaster.BaseDir = BaseDir : License.LicenseMaster.BaseDir = BaseDir
        If Not Master.LicensingMaster.StartUp(LicImage.Image) Then

        End If
        ListView1.LayoutMaster = Master.LayoutMaster

        ' Must run before InitContextMenu, because the menu copies the button captions when it is
        ' built and would otherwise keep the untranslated ones.
        FillTexts()

        ' Val("-1") is -1, so a missing value turns groups on. The setter writes CStr(CInt(True)),
        ' which is "-1", or "0" for False, so the stored value reads back the same way.
        mShowGroups = Val(Registry.Get("Software\NorlaRix\Scheduler", "ShowGroups", "-1")) <> 0
        bGroups.Checked = ShowGroups

        Master.SecurityMaster.Login()

        MainBox = Master.Box
        ' An empty Version marks a fresh store, which gets its identifying header values once.
        If MainBox.TextValue("Version") = "" Then
            MainBox.TextValue("Text") = "NorlaRix.Scheduler"
            MainBox.TextValue("Version") = "1"
            MainBox.TextValue("Id") = "e66fd285-c8b5-48a0-b979-1ad61ddb3ee3"
        End If
        TasksBox = MainBox.Box("Tasks")
        If TasksBox.Boxes.Count Then
            For Each Box2 In TasksBox.Boxes
                AddItem(Box2)
            Next
        End If
        InitContextMenu()

        Initialized = True
        Return True
    End Function

    ''' <summary>
    ''' Setting the value regroups the list right away and saves it to the registry.
    ''' </summary>
    Private Property ShowGroups() As Boolean
        Get
            Return mShowGroups
        End Get
        Set(ByVal Value As Boolean)
            mShowGroups = Value
            ShowListViewGroups()
            Registry.Set("Software\NorlaRix\Scheduler", "ShowGroups", CStr(CInt(Value)))
        End Set
    End Property

    ''' <summary>
    ''' Loads the "Tasks" language section on first use and caches it for the rest of the control's
    ''' life.
    ''' </summary>
    Private Function Texts() As Text.Texts.Languages
        If mTexts Is Nothing Then
            mTexts = SchedulingMaster.Texts.Language("Tasks")
        End If
        Return mTexts
    End Function

    Private Sub FillTexts()
        Dim a As Text.Texts.Languages

        a = Texts()
        a.DefaultLanguage = Application.LanguageISO
        bNew.Text = a.Get("New", bNew.Text)
        bEdit.Text = a.Get("Edit", bEdit.Text)
        bDelete.Text = a.Get("Delete", bDelete.Text)

        bProtocols.Text = a.Get("LogFiles", bProtocols.Text)
        bProtocols.ToolTipText = a.Get("LogFiles", bProtocols.Text)
        bProtocol.Text = a.Get("LogFile", bProtocol.Text)
        bProtocol.ToolTipText = a.Get("LogFile", bProtocol.Text)
        bBackupProt.Text = a.Get("BackupLog", bBackupProt.Text)
        bBackupProt.ToolTipText = a.Get("BackupLog", bBackupProt.Text)
        bSettings.Text = a.Get("Settings", bSettings.Text)
        bGroups.Text = a.Get("ShowGroups", bGroups.Text)
        bStart.Text = a.Get("Start", bStart.Text)
        bStop.Text = a.Get("Stop", bStop.Text)
        bStart.ToolTipText = a.Get("Start", bStart.Text)
        bStop.ToolTipText = a.Get("Stop", bStop.Text)
        ' This caption comes from a fixed three-language choice, not from the Tasks text table.
        bOpenDir.Text = [To].Language("Programmverzeichnis öffnen", "Apri cartella programma", "Open program directory")

        ColumnHeader1.Text = a.Get("Id", ColumnHeader1.Text)
        ColumnHeader4.Text = a.Get("Execution", ColumnHeader4.Text)
        ColumnHeader5.Text = a.Get("Time", ColumnHeader5.Text)
        ColumnHeader2.Text = a.Get("State", ColumnHeader2.Text)
        ColumnHeader3.Text = a.Get("Type", ColumnHeader3.Text)

        a = Nothing
    End Sub

#End Region


#Region " Listview "
    ''' <summary>
    ''' The order matches the column order in the designer: Text, Execution, Time, State, Type.
    ''' Count is 5, which is the number of cells per row. AssignItem uses these values as the cell
    ''' indices.
    ''' </summary>
    Private Enum Cols
        Text
        Execution
        Time
        State
        Type
        Count
    End Enum

    Private Function AddItem(ByVal Box As DataBox) As ListViewItem
        Dim a As ListViewItem

        a = New ListViewItem
        a.Tag = Box
        AssignItem(Box, a)
        ListView1.Items.Add(a)
        Return a
    End Function

    ''' <summary>
    ''' Fills both new and reused rows. A new row has only its main cell, so four empty subitems are
    ''' added to give the five cells that Cols indexes. A row that already has them, as in Edit, is
    ''' overwritten in place.
    ''' </summary>
    Private Sub AssignItem(ByVal Box As DataBox, ByVal Item As ListViewItem)
        Dim i As Int16
        Dim SubItem As ListViewItem.ListViewSubItem
        Dim a As TaskTypes

        Item.Text = Box.Value("Text")
        Item.ToolTipText = Box.Value("Description")

        SubItem = Nothing
        If Item.SubItems.Count = 1 Then
            For i = 1 To 4
                Item.SubItems.Add("")
            Next
        End If
        ' The Execution value is a key looked up in the TimeEditor text section, so the column
        ' shows its translated name, not the stored code.
        Item.SubItems.Item(Cols.Execution).Text = SchedulingMaster.Texts.Language("TimeEditor").Get(Box.Value("Execution"))
        Item.SubItems(Cols.Time).Text = Box.DateValue("StartTime").ToShortTimeString

        SubItem = Item.SubItems(Cols.State)
        If Box.Value("Active") = "1" Then
            SubItem.Text = Texts.Get("Active")
            Item.ForeColor = Color.Black
        Else
            SubItem.Text = Texts.Get("Disabled")
            Item.ForeColor = SystemColors.ControlDarkDark
        End If

        ' Only the Backup type gets image 1 and the backup caption. Every other type value is
        ' shown as an executable task with image 0.
        a = CType(Box.IntegerValue("Type"), TaskTypes)
        If a = TaskTypes.Backup Then
            Item.SubItems(Cols.Type).Text = Texts.Get("Backup")
            Item.ImageIndex = 1
        Else
            Item.SubItems(Cols.Type).Text = Texts.Get("ExeTask")
            Item.ImageIndex = 0
        End If
        DoItemGroup(Item)
    End Sub

    ''' <summary>
    ''' When groups are turned off, all groups are removed first and each row's Group is then
    ''' cleared. When they are on, groups are rebuilt one row at a time by DoItemGroup.
    ''' </summary>
    Private Sub ShowListViewGroups()
        Dim Item As ListViewItem

        If Not ShowGroups Then ListView1.Groups.Clear()
        For Each Item In ListView1.Items
            DoItemGroup(Item)
        Next
    End Sub

    ''' <summary>
    ''' Finds an existing group by header text or creates one, so rows sharing a Group value such as
    ''' "Daily" end up in one group. Rows with an empty Group, or any row while grouping is off, get
    ''' no group.
    ''' </summary>
    Private Sub DoItemGroup(ByVal Item As ListViewItem)
        Dim Box As DataBox
        Dim GroupName As String
        Dim a As ListViewGroup
        Dim b As Boolean

        If ShowGroups Then
            Box = CType(Item.Tag, DataBox)
            GroupName = Box.TextValue("Group")
            If GroupName > "" AndAlso ShowGroups Then
                a = Nothing
                b = False
                For Each a In ListView1.Groups
                    If a.Header = GroupName Then
                        b = True
                        Exit For
                    End If
                Next
                If Not b Then
                    a = New ListViewGroup(GroupName)
                    ListView1.Groups.Add(a)
                End If
                Item.Group = a
            Else
                Item.Group = Nothing
            End If
        Else
            Item.Group = Nothing
        End If
    End Sub

#End Region

#Region " New "
    Private Sub bNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bNew.Click
        NewTask()
    End Sub

    Private Sub NewTask()
        Dim Dialog As TaskDialog
        Dim Box As DataBox
        Dim Item As ListViewItem

        ' The dialog opens 16 pixels below and right of this control's Top and Left.
        Dialog = New TaskDialog
        Dialog.StartPosition = FormStartPosition.Manual
        Dialog.Top = Me.Top + 16
        Dialog.Left = Me.Left + 16
        ' The new record gets a fresh id but is added to TasksBox and saved only if the dialog
        ' returns OK. On cancel it is dropped.
        Box = New DataBox([Get].NewId)
        If Dialog.Fill(Master, Box) = DialogResult.OK Then
            TasksBox.Add(Box)
            Item = AddItem(Box)
            ListView1.SelectedItems.Clear()
            Item.Selected = True
            Item.EnsureVisible()
            TasksBox.SaveToFile()
        End If
    End Sub

#End Region

#Region " Edit "
    Private Sub bEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEdit.Click
        Edit()
    End Sub

    Private Sub Edit()
        Dim Dialog As New TaskDialog
        Dim Box As DataBox
        Dim _Box As DataBox
        Dim Item As ListViewItem

        If ListView1.SelectedItems.Count Then
            Dialog.StartPosition = FormStartPosition.Manual
            Dialog.Top = Me.Top + 16
            Dialog.Left = Me.Left + 16

            Item = ListView1.SelectedItems(0)
            Box = CType(Item.Tag, DataBox)
            ' The dialog edits a clone, so cancelling leaves the stored record and the row
            ' unchanged.
            Box = Box.Clone
            If Dialog.Fill(Master, Box) = DialogResult.OK Then

                ' On OK the clone is added to the original record's parent, and the row's Tag is
                ' pointed at the clone so later actions use the edited record.
                _Box = CType(Item.Tag, DataBox)
                _Box = _Box.Parent
                _Box.Add(Box)

                AssignItem(Box, Item)
                Item.Tag = Box
                TasksBox.SaveToFile()
            End If
        End If
    End Sub
#End Region

#Region " Delete "
    Private Sub bDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDelete.Click
        Delete()
    End Sub

    Private Sub Delete()
        Dim Item As ListViewItem
        Dim Box As DataBox

        If ListView1.SelectedItems.Count Then
            Item = ListView1.SelectedItems(0)
            ' Only the first selected row is deleted, after a Yes/No prompt that shows its text.
            If MsgBox(Texts.Get("MDel", "Do you want to delete the task") & vbCrLf & vbCrLf & Item.Text, MsgBoxStyle.YesNo, bDelete.Text) = MsgBoxResult.Yes Then
                Box = CType(Item.Tag, DataBox)
                TasksBox.Boxes.Remove(Box)
                ListView1.Items.Remove(Item)
                ' Here the whole main box is saved, while New and Edit save only TasksBox.
                MainBox.SaveToFile()
            End If
        End If
    End Sub
#End Region


    Private Sub bGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bGroups.Click
        ' The button's check state is flipped here by late binding, and the new state becomes the
        ' ShowGroups setting.
        sender.Checked = Not sender.Checked
        If Initialized Then ShowGroups = sender.checked
    End Sub

#Region " Start, Stop, execute, backup "
    Private WithEvents BackupMaster As cc.NorlaRix.Backup.BackupMaster
    Private OnTaskExecution As Boolean
    ''' <summary>
    ''' Set by the Stop button and copied into each FileProcessing event, so a running backup can be
    ''' asked to stop.
    ''' </summary>
    Private Break As Boolean
    Friend Shared CryptKey As String = "<CONFIG_CRYPTO_KEY>"
    Private Sub bStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStart.Click
        Dim a As DataBox
        Dim b As SchedulerTask

        ' Runs synchronously. OnTaskExecution stays true for the whole call, and
        ' SelectedIndexChanged reads it to keep Start disabled and Stop enabled. Break is cleared
        ' first so an earlier Stop does not end the new run.
        If ListView1.SelectedItems.Count > 0 Then
            Application.WaitCursor = True
            Break = False
            OnTaskExecution = True
            bStart.Enabled = False
            a = CType(ListView1.SelectedItems(0).Tag, DataBox)
            b = New SchedulerTask(a)
            If b.Type = TaskTypes.Backup Then
                DoBackup(b)
            Else
                DoExecution(b)
            End If
            bStart.Enabled = True
            OnTaskExecution = False
            Application.WaitCursor = False
        End If
    End Sub

    ''' <summary>
    ''' Assigning Master.BackupMaster to the WithEvents field routes its DirProcessing, FileAdded
    ''' and FileProcessing events to the handlers below. The labels are shown only during the run
    ''' and hidden again whatever the outcome.
    ''' </summary>
    Private Sub DoBackup(ByVal Task As SchedulerTask)
        Dim StartTime As cc.NorlaRix.Time.Minute

        Task.InExecution = True
        bStop.Enabled = True
        LabelLogDir.Visible = True
        LabelLogFile.Visible = True
        Try
            StartTime = New Time.Minute(Now)
            BackupMaster = Master.BackupMaster
            If BackupMaster.Fill(Master.LicensingMaster.Licenser, Task.Box, Task.Box.Name) Then
                bStop.Enabled = False
                MsgBox("Ok", MsgBoxStyle.Information, Task.Text)
            Else
                MsgBox(Texts.Get("CopyTestErr", "There was at least one error during the process"), MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox(Texts.Get("CopyTestErr", "There was at least one error during the process") & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try

        bStop.Enabled = False
        LabelLogDir.Visible = False
        LabelLogFile.Visible = False
        Task.InExecution = False
    End Sub

    ''' <summary>
    ''' Launches the task's program and returns without waiting. InExecution is cleared as soon as
    ''' the launch call returns, and the timer reports the exit later. The outer Try also covers
    ''' building the File and checking that it exists.
    ''' </summary>
    Private Sub DoExecution(ByVal Task As SchedulerTask)
        Dim File As File
        Dim arr As String()
        Dim Dir As Dir
        Dim Minute As cc.NorlaRix.Time.Minute
        Dim ss As System.Security.SecureString
        Dim cl As Integer
        Dim domain As String
        Dim user As String

        Try
            File = New File(Task.FileName)
            If File.Exists Then
                Task.InExecution = True
                Try
                    arr = Nothing
                    ' Arguments are stored as one comma-separated string, so "a,b" becomes
                    ' {"a","b"}. An empty string passes Nothing.
                    If Task.Args > "" Then arr = Task.Args.Split(","c)
                    Dir = Nothing
                    If Task.DirName > "" Then Dir = New Data.Dir(Task.DirName)
                    Minute = New Time.Minute(Now)
                    user = Task.Box.Value("UserId")
                    ss = Task.Box.SecureValue("Password", CryptKey)
                    domain = Task.Box.Value("Domain")
                    ' AppClose is in minutes: 30 sets CloseTime to now plus 30 minutes. Zero or a
                    ' negative value leaves CloseTime as it was.
                    cl = Task.Box.IntegerValue("AppClose")
                    If cl > 0 Then
                        Task.CloseTime = Now.AddMinutes(cl)
                    End If
                    ' A Nothing result means the launch failed, and File.LastErr gives the reason.
                    Task.Process = File.Run(arr, Dir, user, ss, domain, Task.RunAsAdmin)
                    If Task.Process Is Nothing Then
                        [Do].Msg("File Error: " & File.LastErr, MsgBoxStyle.Critical, Task.Text)
                    Else
                        ' The start time is recorded and saved only after a successful launch.
                        Task.LastExecutionTime = Minute
                        Task.ExecutionBox.DateValue("LastExecutionTime") = Task.LastExecutionTime.Time
                        Task.ExecutionBox.SaveToFile()
                        If ExeTasks Is Nothing Then ExeTasks = New List(Of SchedulerTask)
                        ExeTasks.Add(Task)
                        [Do].Msg(Texts.Get("M1", "The application runs. There will be a message when it terminates"), MsgBoxStyle.Information, Task.Text)
                        ' One shared timer polls every launched process once a second.
                        If ExeTimer Is Nothing Then ExeTimer = New Timer
                        ExeTimer.Interval = 1000
                        ExeTimer.Start()
                    End If
                Catch ex As Exception
                    MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical, Task.Text)
                End Try
                Task.InExecution = False
            Else
                MsgBox("Error: File not found", MsgBoxStyle.Critical, Task.Text)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical, Task.Text)
        End Try

    End Sub

    Private WithEvents ExeTimer As Timer
    Private ExeTasks As List(Of SchedulerTask)
    ''' <summary>
    ''' Reports at most one finished process per tick. The timer is stopped while the message is
    ''' shown so further ticks cannot stack messages, and it is restarted only if tasks remain.
    ''' Removing from ExeTasks inside the For Each is followed at once by Exit For, so the loop
    ''' never moves on over the changed list.
    ''' </summary>
    Private Sub ExeTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExeTimer.Tick
        Dim Msg As String

        For Each Task As SchedulerTask In ExeTasks
            If Task.Process.HasExited Then
                ExeTimer.Stop()
                Msg = Texts.Get("M2", "The application terminated")
                Msg += vbCrLf & vbCrLf & Task.Text
                [Do].Msg(Msg, MsgBoxStyle.Information, Task.Text)
                ExeTasks.Remove(Task)
                If ExeTasks.Count Then ExeTimer.Start()
                Exit For
            End If
        Next
    End Sub

#End Region

    Private Sub bStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStop.Click
        bStop.Enabled = False
        Break = True
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Edit()
    End Sub


    Private Sub BackupMaster_DirProcessing(ByVal sender As Object, ByVal e As cc.NorlaRix.Backup.BackupDirBeforeEventArgs) Handles BackupMaster.DirProcessing
        LabelLogDir.Font = LabelLogFile.Font
        ' The directory path is shortened with a limit of 50 so it fits the label.
        LabelLogDir.Text = Texts.Get("Processing") & vbCrLf & CType(e.Dir, DataPath).ShortedPath(50)
    End Sub

    Private Sub BackupMaster_FileAdded(ByVal sender As Object, ByVal e As cc.NorlaRix.Backup.BackupFileAfterEventArgs) Handles BackupMaster.FileAdded
        LabelLogFile.Text = Texts.Get("Copied") & " " & CType(e.File, DataPath).Name
    End Sub


    Private Sub BackupMaster_FileProcessing(ByVal sender As Object, ByVal e As cc.NorlaRix.Backup.BackupFileBeforeEventArgs) Handles BackupMaster.FileProcessing
        ' Passes the Stop request to the backup before each file.
        e.Break = Break
    End Sub

#Region " Check "
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count Then
            bEdit.Enabled = True
            bDelete.Enabled = True
            bCopy.Enabled = True

            ' Start and Stop are set from the running flag, so selecting rows during a run does
            ' not re-enable Start.
            bStart.Enabled = Not OnTaskExecution
            bStop.Enabled = OnTaskExecution
        Else
            bEdit.Enabled = False
            bDelete.Enabled = False
            bCopy.Enabled = False

            bStart.Enabled = False
            bStop.Enabled = False
        End If
    End Sub

#End Region

#Region " Settings "
    Private Sub bSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSettings.Click
        Dim d As SettingsDialog

        d = New SettingsDialog
        d.Fill(Master, MainBox)

    End Sub

#End Region

#Region " Copy, Paste "

    ''' <summary>
    ''' Holds the copied row, not a copy of its record, so Paste clones whatever the record holds at
    ''' paste time.
    ''' </summary>
    Private Cliped As ListViewItem

    Private Sub bCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCopy.Click
        bPaste.Enabled = True
        Cliped = ListView1.SelectedItems.Item(0)
    End Sub

    Private Sub bPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPaste.Click
        Dim Id As String
        Dim Box As DataBox
        Dim Box2 As DataBox

        ' A row that has since been removed from the list has no ListView, so pasting after
        ' deleting the copied task does nothing.
        If Not Cliped Is Nothing AndAlso Not Cliped.ListView Is Nothing Then

            Id = [Get].NewId()
            Box = CType(Cliped.Tag, DataBox)
            ' The clone gets a new id and is added under the same parent as the source, which is
            ' then saved.
            Box2 = Box.Clone(Id)
            Box.Parent.Add(Box2)
            Box.Parent.SaveToFile()

            AddItem(Box2).Selected = True
        End If
    End Sub

#End Region

#Region " ContextMenu "
    ''' <summary>
    ''' Each menu entry's Tag is the toolbar button it mirrors. The menu is closed before the click
    ''' is forwarded so it is not left open behind any dialog that opens.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Dim a As ToolStripItem

        a = CType(e.ClickedItem.Tag, ToolStripItem)
        ContextMenuStrip1.Close()
        a.PerformClick()
    End Sub


    Private Sub InitContextMenu()
        Dim a As ToolStripItem

        ' Captions are taken from the buttons at this point, which is why FillTexts must run
        ' first.
        a = ContextMenuStrip1.Items.Add(bNew.Text, bNew.Image)
        a.Tag = bNew
        a = ContextMenuStrip1.Items.Add(bEdit.Text, bEdit.Image)
        a.Tag = bEdit
        a = ContextMenuStrip1.Items.Add(bDelete.Text, bDelete.Image)
        a.Tag = bDelete

        ContextMenuStrip1.Items.Add(New ToolStripSeparator)

        a = ContextMenuStrip1.Items.Add(Texts.Get("Copy"), bCopy.Image)
        a.Tag = bCopy
        a = ContextMenuStrip1.Items.Add(Texts.Get("Paste"), bPaste.Image)
        a.Tag = bPaste

        ContextMenuStrip1.Items.Add(New ToolStripSeparator)
        a = ContextMenuStrip1.Items.Add(Texts.Get("ShowGroups"), bGroups.Image)
        a.Tag = bGroups

    End Sub

    ''' <summary>
    ''' Before showing, each tagged entry copies Enabled and Checked from its button through late
    ''' binding. Separators have no Tag and are skipped.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim a As ToolStripMenuItem

        For Each _Item As ToolStripItem In ContextMenuStrip1.Items
            If Not _Item.Tag Is Nothing Then
                a = CType(_Item, ToolStripMenuItem)
                _Item.Enabled = CBool(_Item.Tag.Enabled)
                a.Checked = CBool(_Item.Tag.checked)
            End If
        Next
    End Sub
#End Region

#Region " Logfiles "

    Private Sub bProtocol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bProtocol.Click
        Dim File As File

        ' Both log files are looked up by fixed names in the executing directory and handed to
        ' File.Run.
        File = Application.Directories.ExecutingDirectory.File("NorlaRix.Scheduler.Log")
        File.Run()
    End Sub

    Private Sub bBackupProt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bBackupProt.Click
        Dim File As File

        File = Application.Directories.ExecutingDirectory.File("NorlaRix.Backup.Log")
        File.Run()
    End Sub
#End Region

    Private Sub bOpenDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOpenDir.Click
        Application.BinDir.Show()
    End Sub

End Class
End Namespace
