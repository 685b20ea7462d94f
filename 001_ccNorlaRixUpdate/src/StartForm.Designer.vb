Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbDir = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.bRun = New System.Windows.Forms.Button()
        Me.chConfirm = New System.Windows.Forms.CheckBox()
        Me.txDir = New System.Windows.Forms.TextBox()
        Me.bEula = New System.Windows.Forms.Button()
        Me.bOpenDir = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 16.0!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.Window
        Me.Label1.Image = Global.cc.NorlaRix.Update.My.Resources.Resources.Icon48is
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.Location = New System.Drawing.Point(11, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(477, 45)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "AI Master"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbDir
        '
        Me.lbDir.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.lbDir.ForeColor = System.Drawing.Color.Silver
        Me.lbDir.Location = New System.Drawing.Point(16, 89)
        Me.lbDir.Name = "lbDir"
        Me.lbDir.Size = New System.Drawing.Size(472, 26)
        Me.lbDir.TabIndex = 1
        Me.lbDir.Text = "Installationsordner:"
        Me.lbDir.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.Label3.ForeColor = System.Drawing.SystemColors.Window
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label3.Location = New System.Drawing.Point(165, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 21)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "NorlaRix "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'bRun
        '
        Me.bRun.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.bRun.Enabled = False
        Me.bRun.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.bRun.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bRun.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.bRun.ForeColor = System.Drawing.SystemColors.Window
        Me.bRun.Location = New System.Drawing.Point(358, 301)
        Me.bRun.Name = "bRun"
        Me.bRun.Size = New System.Drawing.Size(128, 23)
        Me.bRun.TabIndex = 3
        Me.bRun.Text = "Entpacken"
        Me.bRun.UseVisualStyleBackColor = False
        '
        'chConfirm
        '
        Me.chConfirm.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chConfirm.FlatAppearance.BorderSize = 0
        Me.chConfirm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chConfirm.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.chConfirm.ForeColor = System.Drawing.SystemColors.Window
        Me.chConfirm.Location = New System.Drawing.Point(19, 230)
        Me.chConfirm.Name = "chConfirm"
        Me.chConfirm.Size = New System.Drawing.Size(467, 48)
        Me.chConfirm.TabIndex = 4
        Me.chConfirm.Text = "Durch Anklicken des Kästchens bestätige ich, dass ich die EULA gelesen habe und i" &
    "hren Bedingungen zustimme."
        Me.chConfirm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chConfirm.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.chConfirm.UseVisualStyleBackColor = True
        '
        'txDir
        '
        Me.txDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txDir.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.txDir.Location = New System.Drawing.Point(18, 119)
        Me.txDir.Name = "txDir"
        Me.txDir.Size = New System.Drawing.Size(446, 23)
        Me.txDir.TabIndex = 5
        '
        'bEula
        '
        Me.bEula.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.bEula.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.bEula.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bEula.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.bEula.ForeColor = System.Drawing.Color.Silver
        Me.bEula.Location = New System.Drawing.Point(20, 301)
        Me.bEula.Name = "bEula"
        Me.bEula.Size = New System.Drawing.Size(128, 23)
        Me.bEula.TabIndex = 6
        Me.bEula.Text = "Die EULA anzeigen"
        Me.bEula.UseVisualStyleBackColor = False
        '
        'bOpenDir
        '
        Me.bOpenDir.BackColor = System.Drawing.SystemColors.Window
        Me.bOpenDir.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.bOpenDir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bOpenDir.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.bOpenDir.Image = Global.cc.NorlaRix.Update.My.Resources.Resources.folder_into16i
        Me.bOpenDir.Location = New System.Drawing.Point(462, 119)
        Me.bOpenDir.Name = "bOpenDir"
        Me.bOpenDir.Size = New System.Drawing.Size(23, 23)
        Me.bOpenDir.TabIndex = 7
        Me.bOpenDir.TabStop = False
        Me.bOpenDir.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.Label2.ForeColor = System.Drawing.Color.Silver
        Me.Label2.Location = New System.Drawing.Point(17, 146)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(469, 57)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe UI Semibold", 8.75!)
        Me.Label4.ForeColor = System.Drawing.SystemColors.Window
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label4.Location = New System.Drawing.Point(165, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 23)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Software Entpacker"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'StartForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(505, 342)
        Me.Controls.Add(Me.bRun)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bOpenDir)
        Me.Controls.Add(Me.bEula)
        Me.Controls.Add(Me.txDir)
        Me.Controls.Add(Me.chConfirm)
        Me.Controls.Add(Me.lbDir)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StartForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AI Master Unpacker"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbDir As System.Windows.Forms.Label
    Friend WithEvents Label3 As Label
    Friend WithEvents bRun As Button
    Friend WithEvents chConfirm As CheckBox
    Friend WithEvents txDir As TextBox
    Friend WithEvents bEula As Button
    Friend WithEvents bOpenDir As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
End Class
