Namespace cc.NorlaRix.Scheduler
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TasksEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TasksEditor))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.bNew = New System.Windows.Forms.ToolStripButton()
        Me.bEdit = New System.Windows.Forms.ToolStripButton()
        Me.bDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.bCopy = New System.Windows.Forms.ToolStripButton()
        Me.bPaste = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.bStart = New System.Windows.Forms.ToolStripButton()
        Me.bStop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.bProtocols = New System.Windows.Forms.ToolStripDropDownButton()
        Me.bProtocol = New System.Windows.Forms.ToolStripMenuItem()
        Me.bBackupProt = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.bSettings = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.bGroups = New System.Windows.Forms.ToolStripButton()
        Me.ListView1 = New cc.NorlaRix.Control.Standard.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.LicImage = New System.Windows.Forms.Label()
        Me.LabelLogFile = New System.Windows.Forms.Label()
        Me.LabelLogDir = New System.Windows.Forms.Label()
        Me.bOpenDir = New System.Windows.Forms.ToolStripMenuItem()
        Dim ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bNew, Me.bEdit, Me.bDelete, Me.ToolStripSeparator1, Me.bCopy, Me.bPaste, Me.ToolStripSeparator5, Me.bStart, Me.bStop, Me.ToolStripSeparator3, Me.bProtocols, Me.ToolStripSeparator2, Me.bSettings, Me.ToolStripSeparator4, Me.bGroups})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(604, 31)
        Me.ToolStrip1.TabIndex = 3
        '
        'bNew
        '
        Me.bNew.Image = CType(resources.GetObject("bNew.Image"), System.Drawing.Image)
        Me.bNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bNew.Name = "bNew"
        Me.bNew.Size = New System.Drawing.Size(83, 28)
        Me.bNew.Text = "New task"
        Me.bNew.ToolTipText = "Add a new task to the scheduler"
        '
        'bEdit
        '
        Me.bEdit.Enabled = False
        Me.bEdit.Image = CType(resources.GetObject("bEdit.Image"), System.Drawing.Image)
        Me.bEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bEdit.Name = "bEdit"
        Me.bEdit.Size = New System.Drawing.Size(79, 28)
        Me.bEdit.Text = "Edit task"
        Me.bEdit.ToolTipText = "Edit the scheduler task"
        '
        'bDelete
        '
        Me.bDelete.Enabled = False
        Me.bDelete.Image = CType(resources.GetObject("bDelete.Image"), System.Drawing.Image)
        Me.bDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bDelete.Name = "bDelete"
        Me.bDelete.Size = New System.Drawing.Size(95, 28)
        Me.bDelete.Text = "Delete Task"
        Me.bDelete.ToolTipText = "Delete the scheduler task"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'bCopy
        '
        Me.bCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bCopy.Enabled = False
        Me.bCopy.Image = CType(resources.GetObject("bCopy.Image"), System.Drawing.Image)
        Me.bCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bCopy.Name = "bCopy"
        Me.bCopy.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bCopy.Size = New System.Drawing.Size(30, 28)
        '
        'bPaste
        '
        Me.bPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bPaste.Enabled = False
        Me.bPaste.Image = CType(resources.GetObject("bPaste.Image"), System.Drawing.Image)
        Me.bPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bPaste.Name = "bPaste"
        Me.bPaste.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.bPaste.Size = New System.Drawing.Size(30, 28)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 31)
        '
        'bStart
        '
        Me.bStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStart.Enabled = False
        Me.bStart.Image = Global.My.Resources.Resources.StartTask24
        Me.bStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bStart.Name = "bStart"
        Me.bStart.Size = New System.Drawing.Size(28, 28)
        Me.bStart.Text = "Start Task"
        '
        'bStop
        '
        Me.bStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStop.Enabled = False
        Me.bStop.Image = Global.My.Resources.Resources.StopTask24
        Me.bStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bStop.Name = "bStop"
        Me.bStop.Size = New System.Drawing.Size(28, 28)
        Me.bStop.Text = "Stop Task"
        Me.bStop.ToolTipText = "Stop Tasks"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 31)
        '
        'bProtocols
        '
        Me.bProtocols.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bProtocols.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bProtocol, Me.bBackupProt, ToolStripSeparator6, Me.bOpenDir})
        Me.bProtocols.Image = CType(resources.GetObject("bProtocols.Image"), System.Drawing.Image)
        Me.bProtocols.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bProtocols.Name = "bProtocols"
        Me.bProtocols.Size = New System.Drawing.Size(37, 28)
        Me.bProtocols.Text = "View logfiles"
        '
        'bProtocol
        '
        Me.bProtocol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.bProtocol.Name = "bProtocol"
        Me.bProtocol.Size = New System.Drawing.Size(177, 22)
        Me.bProtocol.Text = "View system logfile"
        '
        'bBackupProt
        '
        Me.bBackupProt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.bBackupProt.Name = "bBackupProt"
        Me.bBackupProt.Size = New System.Drawing.Size(177, 22)
        Me.bBackupProt.Text = "View backup logfile"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'bSettings
        '
        Me.bSettings.Image = CType(resources.GetObject("bSettings.Image"), System.Drawing.Image)
        Me.bSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bSettings.Name = "bSettings"
        Me.bSettings.Size = New System.Drawing.Size(77, 28)
        Me.bSettings.Text = "Settings"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 31)
        '
        'bGroups
        '
        Me.bGroups.Checked = True
        Me.bGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.bGroups.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bGroups.Image = CType(resources.GetObject("bGroups.Image"), System.Drawing.Image)
        Me.bGroups.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bGroups.Name = "bGroups"
        Me.bGroups.Size = New System.Drawing.Size(28, 28)
        Me.bGroups.Text = "Groups"
        '
        'ListView1
        '
        Me.ListView1.AllowColumnReorder = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.IsUserDrawn = False
        Me.ListView1.LargeImageList = Me.ImageList2
        Me.ListView1.LayoutMaster = Nothing
        Me.ListView1.LayoutName = "ListView1Layout"
        Me.ListView1.Location = New System.Drawing.Point(0, 31)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowItemToolTips = True
        Me.ListView1.Size = New System.Drawing.Size(604, 393)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 4
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Task Id"
        Me.ColumnHeader1.Width = 320
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Execution"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Time"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "State"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Type"
        Me.ColumnHeader3.Width = 120
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "gear_run32.png")
        Me.ImageList2.Images.SetKeyName(1, "data_gear32.png")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "gear_run16.bmp")
        Me.ImageList1.Images.SetKeyName(1, "data_gear16.bmp")
        Me.ImageList1.Images.SetKeyName(2, "gear.png")
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "gear_stop.png")
        '
        'LicImage
        '
        Me.LicImage.Image = CType(resources.GetObject("LicImage.Image"), System.Drawing.Image)
        Me.LicImage.Location = New System.Drawing.Point(80, 299)
        Me.LicImage.Name = "LicImage"
        Me.LicImage.Size = New System.Drawing.Size(100, 23)
        Me.LicImage.TabIndex = 5
        Me.LicImage.Visible = False
        '
        'LabelLogFile
        '
        Me.LabelLogFile.BackColor = System.Drawing.Color.CornflowerBlue
        Me.LabelLogFile.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelLogFile.ForeColor = System.Drawing.SystemColors.Window
        Me.LabelLogFile.Location = New System.Drawing.Point(0, 454)
        Me.LabelLogFile.Name = "LabelLogFile"
        Me.LabelLogFile.Size = New System.Drawing.Size(604, 24)
        Me.LabelLogFile.TabIndex = 12
        Me.LabelLogFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelLogFile.Visible = False
        '
        'LabelLogDir
        '
        Me.LabelLogDir.BackColor = System.Drawing.Color.RoyalBlue
        Me.LabelLogDir.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelLogDir.ForeColor = System.Drawing.SystemColors.Window
        Me.LabelLogDir.Location = New System.Drawing.Point(0, 424)
        Me.LabelLogDir.Name = "LabelLogDir"
        Me.LabelLogDir.Size = New System.Drawing.Size(604, 30)
        Me.LabelLogDir.TabIndex = 11
        Me.LabelLogDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelLogDir.Visible = False
        '
        'ToolStripSeparator6
        '
        ToolStripSeparator6.Name = "ToolStripSeparator6"
        ToolStripSeparator6.Size = New System.Drawing.Size(174, 6)
        '
        'bOpenDir
        '
        Me.bOpenDir.Name = "bOpenDir"
        Me.bOpenDir.Size = New System.Drawing.Size(177, 22)
        Me.bOpenDir.Text = "Open program dir"
        '
        'TasksEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.LabelLogDir)
        Me.Controls.Add(Me.LicImage)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.LabelLogFile)
        Me.Name = "TasksEditor"
        Me.Size = New System.Drawing.Size(604, 478)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents bNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents bEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents bDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ListView1 As cc.NorlaRix.Control.Standard.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LicImage As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents bPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bGroups As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents bStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents LabelLogFile As System.Windows.Forms.Label
    Friend WithEvents LabelLogDir As System.Windows.Forms.Label
    Friend WithEvents bProtocols As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents bProtocol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bBackupProt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bOpenDir As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
