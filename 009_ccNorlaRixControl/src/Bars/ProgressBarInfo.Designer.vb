Namespace Bars
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressBarInfo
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
        Me.lLabelMax = New System.Windows.Forms.Label()
        Me.lMaxText = New System.Windows.Forms.Label()
        Me.lLabelDiff = New System.Windows.Forms.Label()
        Me.lDiffText = New System.Windows.Forms.Label()
        Me.lLabelValue = New System.Windows.Forms.Label()
        Me.lValueText = New System.Windows.Forms.Label()
        Me.lLabelMax1 = New System.Windows.Forms.Label()
        Me.lLabelDiff1 = New System.Windows.Forms.Label()
        Me.lLabelValue1 = New System.Windows.Forms.Label()
        Me.lLabelMax2 = New System.Windows.Forms.Label()
        Me.lLabelDiff2 = New System.Windows.Forms.Label()
        Me.lLabelValue2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lLabelMax
        '
        Me.lLabelMax.BackColor = System.Drawing.Color.Transparent
        Me.lLabelMax.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lLabelMax.Location = New System.Drawing.Point(108, 31)
        Me.lLabelMax.Name = "lLabelMax"
        Me.lLabelMax.Size = New System.Drawing.Size(60, 14)
        Me.lLabelMax.TabIndex = 14
        Me.lLabelMax.Text = "54000"
        Me.lLabelMax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lMaxText
        '
        Me.lMaxText.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lMaxText.ForeColor = System.Drawing.SystemColors.Window
        Me.lMaxText.Location = New System.Drawing.Point(3, 30)
        Me.lMaxText.Name = "lMaxText"
        Me.lMaxText.Size = New System.Drawing.Size(100, 14)
        Me.lMaxText.TabIndex = 13
        Me.lMaxText.Text = "Anzahl Steps:"
        Me.lMaxText.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lLabelDiff
        '
        Me.lLabelDiff.BackColor = System.Drawing.Color.Transparent
        Me.lLabelDiff.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelDiff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelDiff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lLabelDiff.Location = New System.Drawing.Point(108, 16)
        Me.lLabelDiff.Name = "lLabelDiff"
        Me.lLabelDiff.Size = New System.Drawing.Size(60, 14)
        Me.lLabelDiff.TabIndex = 12
        Me.lLabelDiff.Text = "18540"
        Me.lLabelDiff.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lDiffText
        '
        Me.lDiffText.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lDiffText.ForeColor = System.Drawing.SystemColors.Window
        Me.lDiffText.Location = New System.Drawing.Point(3, 15)
        Me.lDiffText.Name = "lDiffText"
        Me.lDiffText.Size = New System.Drawing.Size(100, 14)
        Me.lDiffText.TabIndex = 11
        Me.lDiffText.Text = "Fehlt noch:"
        Me.lDiffText.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lLabelValue
        '
        Me.lLabelValue.BackColor = System.Drawing.Color.Transparent
        Me.lLabelValue.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lLabelValue.Location = New System.Drawing.Point(108, 1)
        Me.lLabelValue.Name = "lLabelValue"
        Me.lLabelValue.Size = New System.Drawing.Size(60, 14)
        Me.lLabelValue.TabIndex = 10
        Me.lLabelValue.Text = "1220"
        Me.lLabelValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lValueText
        '
        Me.lValueText.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lValueText.ForeColor = System.Drawing.SystemColors.Window
        Me.lValueText.Location = New System.Drawing.Point(3, 0)
        Me.lValueText.Name = "lValueText"
        Me.lValueText.Size = New System.Drawing.Size(100, 14)
        Me.lValueText.TabIndex = 9
        Me.lValueText.Text = "Durchlaufen:"
        Me.lValueText.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lLabelMax1
        '
        Me.lLabelMax1.BackColor = System.Drawing.Color.Transparent
        Me.lLabelMax1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelMax1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelMax1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lLabelMax1.Location = New System.Drawing.Point(174, 31)
        Me.lLabelMax1.Name = "lLabelMax1"
        Me.lLabelMax1.Size = New System.Drawing.Size(50, 14)
        Me.lLabelMax1.TabIndex = 17
        Me.lLabelMax1.Text = "10:44"
        Me.lLabelMax1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lLabelDiff1
        '
        Me.lLabelDiff1.BackColor = System.Drawing.Color.Transparent
        Me.lLabelDiff1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelDiff1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelDiff1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lLabelDiff1.Location = New System.Drawing.Point(174, 16)
        Me.lLabelDiff1.Name = "lLabelDiff1"
        Me.lLabelDiff1.Size = New System.Drawing.Size(50, 14)
        Me.lLabelDiff1.TabIndex = 16
        Me.lLabelDiff1.Text = "82%"
        Me.lLabelDiff1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lLabelValue1
        '
        Me.lLabelValue1.BackColor = System.Drawing.Color.Transparent
        Me.lLabelValue1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelValue1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelValue1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lLabelValue1.Location = New System.Drawing.Point(174, 1)
        Me.lLabelValue1.Name = "lLabelValue1"
        Me.lLabelValue1.Size = New System.Drawing.Size(50, 14)
        Me.lLabelValue1.TabIndex = 15
        Me.lLabelValue1.Text = "12%"
        Me.lLabelValue1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lLabelMax2
        '
        Me.lLabelMax2.BackColor = System.Drawing.Color.Transparent
        Me.lLabelMax2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelMax2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelMax2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lLabelMax2.Location = New System.Drawing.Point(230, 31)
        Me.lLabelMax2.Name = "lLabelMax2"
        Me.lLabelMax2.Size = New System.Drawing.Size(50, 14)
        Me.lLabelMax2.TabIndex = 20
        Me.lLabelMax2.Text = "20 sec"
        Me.lLabelMax2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lLabelDiff2
        '
        Me.lLabelDiff2.BackColor = System.Drawing.Color.Transparent
        Me.lLabelDiff2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelDiff2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelDiff2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lLabelDiff2.Location = New System.Drawing.Point(230, 16)
        Me.lLabelDiff2.Name = "lLabelDiff2"
        Me.lLabelDiff2.Size = New System.Drawing.Size(50, 14)
        Me.lLabelDiff2.TabIndex = 19
        Me.lLabelDiff2.Text = "15 sec"
        Me.lLabelDiff2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lLabelValue2
        '
        Me.lLabelValue2.BackColor = System.Drawing.Color.Transparent
        Me.lLabelValue2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lLabelValue2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lLabelValue2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lLabelValue2.Location = New System.Drawing.Point(230, 1)
        Me.lLabelValue2.Name = "lLabelValue2"
        Me.lLabelValue2.Size = New System.Drawing.Size(50, 14)
        Me.lLabelValue2.TabIndex = 18
        Me.lLabelValue2.Text = "5 sec"
        Me.lLabelValue2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Location = New System.Drawing.Point(171, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1, 45)
        Me.Label1.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.Location = New System.Drawing.Point(223, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(1, 45)
        Me.Label2.TabIndex = 22
        '
        'ProgressBarInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lLabelMax2)
        Me.Controls.Add(Me.lLabelDiff2)
        Me.Controls.Add(Me.lLabelValue2)
        Me.Controls.Add(Me.lLabelMax1)
        Me.Controls.Add(Me.lLabelDiff1)
        Me.Controls.Add(Me.lLabelValue1)
        Me.Controls.Add(Me.lLabelMax)
        Me.Controls.Add(Me.lMaxText)
        Me.Controls.Add(Me.lLabelDiff)
        Me.Controls.Add(Me.lDiffText)
        Me.Controls.Add(Me.lLabelValue)
        Me.Controls.Add(Me.lValueText)
        Me.Name = "ProgressBarInfo"
        Me.Size = New System.Drawing.Size(543, 45)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lLabelMax As System.Windows.Forms.Label
    Friend WithEvents lMaxText As System.Windows.Forms.Label
    Friend WithEvents lLabelDiff As System.Windows.Forms.Label
    Friend WithEvents lDiffText As System.Windows.Forms.Label
    Friend WithEvents lLabelValue As System.Windows.Forms.Label
    Friend WithEvents lValueText As System.Windows.Forms.Label
    Friend WithEvents lLabelMax1 As System.Windows.Forms.Label
    Friend WithEvents lLabelDiff1 As System.Windows.Forms.Label
    Friend WithEvents lLabelValue1 As System.Windows.Forms.Label
    Friend WithEvents lLabelMax2 As System.Windows.Forms.Label
    Friend WithEvents lLabelDiff2 As System.Windows.Forms.Label
    Friend WithEvents lLabelValue2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
End Namespace
