Namespace NorlaRix.Security

    Partial Friend Class ConfirmationForm
        Inherits System.Windows.Forms.Form

        ' Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        ' NOTE: The following procedure is required by the Windows Form Designer
        ' It can be modified using the Windows Form Designer.  
        ' Do not modify it using the code editor.
        Friend WithEvents bCancel As System.Windows.Forms.Button
        Friend WithEvents bOk As System.Windows.Forms.Button
        Friend WithEvents txRequest As System.Windows.Forms.TextBox
        Friend WithEvents txCode As System.Windows.Forms.TextBox
        Friend WithEvents lbCode As System.Windows.Forms.Label
        Friend WithEvents lbInfo As System.Windows.Forms.Label
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.bCancel = New System.Windows.Forms.Button()
            Me.bOk = New System.Windows.Forms.Button()
            Me.txRequest = New System.Windows.Forms.TextBox()
            Me.txCode = New System.Windows.Forms.TextBox()
            Me.lbCode = New System.Windows.Forms.Label()
            Me.lbInfo = New System.Windows.Forms.Label()
            Me.lbDescription = New System.Windows.Forms.Label()
            Me.lbInfo2 = New System.Windows.Forms.Label()
            Me.ImageLabel = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'bCancel
            '
            Me.bCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.bCancel.Location = New System.Drawing.Point(412, 255)
            Me.bCancel.Name = "bCancel"
            Me.bCancel.Size = New System.Drawing.Size(100, 38)
            Me.bCancel.TabIndex = 1
            Me.bCancel.Text = "Cancel"
            '
            'bOk
            '
            Me.bOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.bOk.Enabled = False
            Me.bOk.Location = New System.Drawing.Point(412, 215)
            Me.bOk.Name = "bOk"
            Me.bOk.Size = New System.Drawing.Size(100, 37)
            Me.bOk.TabIndex = 0
            Me.bOk.Text = "OK"
            '
            'txRequest
            '
            Me.txRequest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txRequest.BackColor = System.Drawing.Color.Honeydew
            Me.txRequest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txRequest.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
            Me.txRequest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txRequest.Location = New System.Drawing.Point(241, 187)
            Me.txRequest.Name = "txRequest"
            Me.txRequest.ReadOnly = True
            Me.txRequest.Size = New System.Drawing.Size(100, 21)
            Me.txRequest.TabIndex = 2
            Me.txRequest.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'txCode
            '
            Me.txCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txCode.BackColor = System.Drawing.Color.White
            Me.txCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
            Me.txCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txCode.Location = New System.Drawing.Point(241, 215)
            Me.txCode.Name = "txCode"
            Me.txCode.Size = New System.Drawing.Size(100, 21)
            Me.txCode.TabIndex = 3
            Me.txCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'lbCode
            '
            Me.lbCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lbCode.Location = New System.Drawing.Point(63, 198)
            Me.lbCode.Name = "lbCode"
            Me.lbCode.Size = New System.Drawing.Size(172, 53)
            Me.lbCode.TabIndex = 5
            Me.lbCode.Text = "Input confirmation code"
            Me.lbCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'lbInfo
            '
            Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lbInfo.Location = New System.Drawing.Point(77, 9)
            Me.lbInfo.Name = "lbInfo"
            Me.lbInfo.Size = New System.Drawing.Size(435, 67)
            Me.lbInfo.TabIndex = 6
            Me.lbInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'lbDescription
            '
            Me.lbDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbDescription.BackColor = System.Drawing.Color.Honeydew
            Me.lbDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.lbDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lbDescription.Location = New System.Drawing.Point(58, 78)
            Me.lbDescription.Name = "lbDescription"
            Me.lbDescription.Size = New System.Drawing.Size(466, 75)
            Me.lbDescription.TabIndex = 10
            Me.lbDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'lbInfo2
            '
            Me.lbInfo2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbInfo2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lbInfo2.Location = New System.Drawing.Point(77, 134)
            Me.lbInfo2.Name = "lbInfo2"
            Me.lbInfo2.Size = New System.Drawing.Size(435, 126)
            Me.lbInfo2.TabIndex = 11
            Me.lbInfo2.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'ImageLabel
            '
            Me.ImageLabel.BackColor = System.Drawing.Color.Gold
            Me.ImageLabel.Dock = System.Windows.Forms.DockStyle.Left
            Me.ImageLabel.Image = Global.cc.My.Resources.Resources.question_and_answer48is
            Me.ImageLabel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
            Me.ImageLabel.Location = New System.Drawing.Point(0, 0)
            Me.ImageLabel.Name = "ImageLabel"
            Me.ImageLabel.Padding = New System.Windows.Forms.Padding(4, 10, 0, 0)
            Me.ImageLabel.Size = New System.Drawing.Size(58, 306)
            Me.ImageLabel.TabIndex = 9
            '
            'ConfirmationForm
            '
            Me.AcceptButton = Me.bOk
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.BackColor = System.Drawing.SystemColors.Window
            Me.CancelButton = Me.bCancel
            Me.ClientSize = New System.Drawing.Size(524, 306)
            Me.Controls.Add(Me.lbDescription)
            Me.Controls.Add(Me.ImageLabel)
            Me.Controls.Add(Me.lbInfo)
            Me.Controls.Add(Me.lbCode)
            Me.Controls.Add(Me.txCode)
            Me.Controls.Add(Me.txRequest)
            Me.Controls.Add(Me.bOk)
            Me.Controls.Add(Me.bCancel)
            Me.Controls.Add(Me.lbInfo2)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ConfirmationForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Authorization"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents ImageLabel As System.Windows.Forms.Label
        Friend WithEvents lbDescription As System.Windows.Forms.Label
        Friend WithEvents lbInfo2 As System.Windows.Forms.Label

    End Class
End Namespace
