' Carries the dialog result passed with a license panel's AfterCloseRequest event.
Namespace Design
Public Class LicenseDialogResultEventArgs
    Inherits System.EventArgs

    Public ReadOnly Result As System.Windows.Forms.DialogResult

    Public Sub New(ByVal Result As System.Windows.Forms.DialogResult)
        Me.Result = Result
    End Sub
End Class
End Namespace
