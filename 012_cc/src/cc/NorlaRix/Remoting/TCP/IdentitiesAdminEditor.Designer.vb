Namespace cc.NorlaRix.Remoting.TCP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IdentitiesAdminEditor
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.IdentitiesUserEditor1 = New cc.NorlaRix.Remoting.TCP.IdentitiesUserEditor()
        Me.bShutDown = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Listbox = New System.Windows.Forms.ListBox()
        Me.bDeleteMsg = New System.Windows.Forms.Button()
        Me.bSaveMsg = New System.Windows.Forms.Button()
        Me.bClearShutdown = New System.Windows.Forms.Button()
        Me.bDownMsg = New System.Windows.Forms.Button()
        Me.bRemote = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'IdentitiesUserEditor1
        '
        Me.IdentitiesUserEditor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IdentitiesUserEditor1.Location = New System.Drawing.Point(0, 0)
        Me.IdentitiesUserEditor1.Name = "IdentitiesUserEditor1"
        Me.IdentitiesUserEditor1.Size = New System.Drawing.Size(577, 452)
        Me.IdentitiesUserEditor1.TabIndex = 0
        '
        'bShutDown
        '
        Me.bShutDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bShutDown.Enabled = False
        Me.bShutDown.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bShutDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bShutDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bShutDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bShutDown.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bShutDown.Location = New System.Drawing.Point(3, 425)
        Me.bShutDown.Name = "bShutDown"
        Me.bShutDown.Size = New System.Drawing.Size(126, 24)
        Me.bShutDown.TabIndex = 16
        Me.bShutDown.Text = "Shut down"
        Me.bShutDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bShutDown.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.bShutDown.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.bRemote)
        Me.Panel1.Controls.Add(Me.Listbox)
        Me.Panel1.Controls.Add(Me.bDeleteMsg)
        Me.Panel1.Controls.Add(Me.bSaveMsg)
        Me.Panel1.Controls.Add(Me.bClearShutdown)
        Me.Panel1.Controls.Add(Me.bDownMsg)
        Me.Panel1.Controls.Add(Me.bShutDown)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(577, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(131, 452)
        Me.Panel1.TabIndex = 17
        '
        'Listbox
        '
        Me.Listbox.FormattingEnabled = True
        Me.Listbox.Location = New System.Drawing.Point(3, 3)
        Me.Listbox.Name = "Listbox"
        Me.Listbox.Size = New System.Drawing.Size(126, 186)
        Me.Listbox.TabIndex = 22
        '
        'bDeleteMsg
        '
        Me.bDeleteMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDeleteMsg.Enabled = False
        Me.bDeleteMsg.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bDeleteMsg.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bDeleteMsg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bDeleteMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDeleteMsg.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bDeleteMsg.Location = New System.Drawing.Point(3, 220)
        Me.bDeleteMsg.Name = "bDeleteMsg"
        Me.bDeleteMsg.Size = New System.Drawing.Size(126, 24)
        Me.bDeleteMsg.TabIndex = 21
        Me.bDeleteMsg.Text = "Delete message"
        Me.bDeleteMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bDeleteMsg.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.bDeleteMsg.UseVisualStyleBackColor = True
        '
        'bSaveMsg
        '
        Me.bSaveMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSaveMsg.Enabled = False
        Me.bSaveMsg.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bSaveMsg.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bSaveMsg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bSaveMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSaveMsg.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bSaveMsg.Location = New System.Drawing.Point(3, 190)
        Me.bSaveMsg.Name = "bSaveMsg"
        Me.bSaveMsg.Size = New System.Drawing.Size(126, 24)
        Me.bSaveMsg.TabIndex = 20
        Me.bSaveMsg.Text = "Save message"
        Me.bSaveMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bSaveMsg.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.bSaveMsg.UseVisualStyleBackColor = True
        '
        'bClearShutdown
        '
        Me.bClearShutdown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bClearShutdown.Enabled = False
        Me.bClearShutdown.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bClearShutdown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bClearShutdown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bClearShutdown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bClearShutdown.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bClearShutdown.Location = New System.Drawing.Point(3, 395)
        Me.bClearShutdown.Name = "bClearShutdown"
        Me.bClearShutdown.Size = New System.Drawing.Size(126, 24)
        Me.bClearShutdown.TabIndex = 18
        Me.bClearShutdown.Text = "Clear shut down"
        Me.bClearShutdown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bClearShutdown.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.bClearShutdown.UseVisualStyleBackColor = True
        '
        'bDownMsg
        '
        Me.bDownMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDownMsg.Enabled = False
        Me.bDownMsg.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bDownMsg.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bDownMsg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bDownMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDownMsg.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bDownMsg.Location = New System.Drawing.Point(3, 365)
        Me.bDownMsg.Name = "bDownMsg"
        Me.bDownMsg.Size = New System.Drawing.Size(126, 24)
        Me.bDownMsg.TabIndex = 17
        Me.bDownMsg.Text = "Down message"
        Me.bDownMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bDownMsg.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.bDownMsg.UseVisualStyleBackColor = True
        '
        'bRemote
        '
        Me.bRemote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bRemote.Enabled = False
        Me.bRemote.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.bRemote.FlatAppearance.MouseOverBackColor = System.Drawing.Color.NavajoWhite
        Me.bRemote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bRemote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bRemote.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bRemote.Location = New System.Drawing.Point(3, 289)
        Me.bRemote.Name = "bRemote"
        Me.bRemote.Size = New System.Drawing.Size(126, 24)
        Me.bRemote.TabIndex = 23
        Me.bRemote.Text = "Remote support"
        Me.bRemote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bRemote.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.bRemote.UseVisualStyleBackColor = True
        '
        'IdentitiesAdminEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.IdentitiesUserEditor1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "IdentitiesAdminEditor"
        Me.Size = New System.Drawing.Size(708, 452)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents IdentitiesUserEditor1 As cc.NorlaRix.Remoting.TCP.IdentitiesUserEditor
    Friend WithEvents bShutDown As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents bDownMsg As System.Windows.Forms.Button
    Friend WithEvents bClearShutdown As System.Windows.Forms.Button
    Friend WithEvents bDeleteMsg As System.Windows.Forms.Button
    Friend WithEvents bSaveMsg As System.Windows.Forms.Button
    Friend WithEvents Listbox As System.Windows.Forms.ListBox
    Friend WithEvents bRemote As System.Windows.Forms.Button

End Class
End Namespace
