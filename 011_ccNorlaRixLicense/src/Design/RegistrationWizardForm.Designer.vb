Imports System.ComponentModel

Namespace Design
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegistrationWizardForm
    Inherits System.Windows.Forms.Form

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
        Me.RegistrationWizard1 = New cc.NorlaRix.License.Design.RegistrationWizard
        Me.SuspendLayout()
        '
        'RegistrationWizard1
        '
        Me.RegistrationWizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RegistrationWizard1.Location = New System.Drawing.Point(0, 0)
        Me.RegistrationWizard1.Name = "RegistrationWizard1"
        Me.RegistrationWizard1.Size = New System.Drawing.Size(559, 399)
        Me.RegistrationWizard1.TabIndex = 0
        '
        'RegistrationWizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(559, 399)
        Me.Controls.Add(Me.RegistrationWizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "RegistrationWizardForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Registration"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RegistrationWizard1 As cc.NorlaRix.License.Design.RegistrationWizard
End Class
End Namespace
