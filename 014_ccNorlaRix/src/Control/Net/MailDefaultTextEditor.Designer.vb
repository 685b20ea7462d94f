Namespace Control.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MailDefaultTextEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.lbText = New System.Windows.Forms.Label()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.MailTextsEditor = New WordMailEditor()
        Me.txText = New TextControl()
        Me.SuspendLayout()
        '
        'lbText
        '
        Me.lbText.Location = New System.Drawing.Point(0, 0)
        Me.lbText.Name = "lbText"
        Me.lbText.Size = New System.Drawing.Size(1040, 13)
        Me.lbText.TabIndex = 0
        Me.lbText.Text = "Text"
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Location = New System.Drawing.Point(0, 40)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(1040, 18)
        Me.lbInfo.TabIndex = 2
        Me.lbInfo.Text = "Info"
        Me.lbInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MailTextsEditor
        '
        Me.MailTextsEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MailTextsEditor.DefaultLanguage = cc.World.LanguageIds.English
        Me.MailTextsEditor.IsDefaultTabColors = True
        Me.MailTextsEditor.IsLabelBorder = False
        Me.MailTextsEditor.IsLabelVisible = False
        Me.MailTextsEditor.IsReadOnly = False
        Me.MailTextsEditor.LabelText = "Text"
        Me.MailTextsEditor.Location = New System.Drawing.Point(0, 61)
        Me.MailTextsEditor.Name = "MailTextsEditor"
        Me.MailTextsEditor.Size = New System.Drawing.Size(1040, 484)
        Me.MailTextsEditor.TabIndex = 3
        Me.MailTextsEditor.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        '
        'txText
        '
        Me.txText.AllowedChars = Nothing
        Me.txText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.txText.IsBold = True
        Me.txText.IsFieldBold = True
        Me.txText.IsLabelBorder = True
        Me.txText.IsLabelOnTop = False
        Me.txText.IsPinEnabled = False
        Me.txText.IsReadOnly = False
        Me.txText.IsUpper = False
        Me.txText.LabelText = "Name"
        Me.txText.LabelWidth = 80
        Me.txText.Location = New System.Drawing.Point(0, 16)
        Me.txText.MaxFieldWidth = 0
        Me.txText.MaxTextLen = 32767
        Me.txText.Name = "txText"
        Me.txText.Size = New System.Drawing.Size(1040, 20)
        Me.txText.TabIndex = 1
        '
        'MailDefaultTextEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.txText)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.MailTextsEditor)
        Me.Controls.Add(Me.lbText)
        Me.Name = "MailDefaultTextEditor"
        Me.Size = New System.Drawing.Size(1040, 545)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbText As System.Windows.Forms.Label
    Friend WithEvents MailTextsEditor As WordMailEditor
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Public WithEvents txText As TextControl

End Class
End Namespace
