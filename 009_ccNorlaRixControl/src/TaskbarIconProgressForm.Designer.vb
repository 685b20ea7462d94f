Partial Class TaskbarIconProgressForm

    Friend WithEvents Button1 As Button

    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(120, 114)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(121, 65)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ProgressForm
        '
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.Button1)
        Me.Name = "ProgressForm"
        Me.ResumeLayout(False)

    End Sub

End Class
