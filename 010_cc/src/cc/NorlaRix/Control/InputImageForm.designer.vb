Namespace cc.NorlaRix.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputImageForm
    Inherits Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ImageControl = New cc.NorlaRix.Control.ImageControl
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Enabled = False
        Me.OK_Button.Location = New System.Drawing.Point(925, 12)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(925, 41)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        '
        'ImageControl
        '
        Me.ImageControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImageControl.ButtonImageStyle = cc.NorlaRix.Control.ImageField.ButtonImageStyles.Size24i
        Me.ImageControl.ImageFiles = Nothing
        Me.ImageControl.IsAnnotations = False
        Me.ImageControl.IsAutoSelect = True
        Me.ImageControl.IsBold = False
        Me.ImageControl.IsEnableDragDrop = True
        Me.ImageControl.IsImageSizing = True
        Me.ImageControl.IsIncludePdf = False
        Me.ImageControl.IsLabelBorder = True
        Me.ImageControl.IsLabelVisible = True
        Me.ImageControl.IsReadOnly = False
        Me.ImageControl.IsSetChangedOnFileSelect = True
        Me.ImageControl.IsSingleImage = True
        Me.ImageControl.IsToolbarRight = True
        Me.ImageControl.IsTouchMode = False
        Me.ImageControl.IsZoom = False
        Me.ImageControl.Text = "ImageControl"
        Me.ImageControl.LabelWidth = 220
        Me.ImageControl.Location = New System.Drawing.Point(12, 12)
        Me.ImageControl.MaxFieldWidth = 0
        Me.ImageControl.Name = "ImageControl"
        Me.ImageControl.Size = New System.Drawing.Size(907, 535)
        Me.ImageControl.TabIndex = 0
        Me.ImageControl.ThumbnailSize = 84
        '
        'InputImageForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(1004, 559)
        Me.Controls.Add(Me.ImageControl)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InputImageForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Image input"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Public WithEvents ImageControl As cc.NorlaRix.Control.ImageControl
End Class
End Namespace
