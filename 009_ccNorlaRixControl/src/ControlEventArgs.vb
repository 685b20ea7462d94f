''' <summary>
''' Wrap the affected control in event data using the Windows Forms base type; the Before variant
''' adds a writable Cancel flag for handlers to set.
''' </summary>
Public Class ControlEventArgs : Inherits System.Windows.Forms.ControlEventArgs
    Public Sub New(Control As System.Windows.Forms.Control)
        MyBase.New(Control)
    End Sub
End Class

Public Class ControlBeforeEventArgs : Inherits ControlEventArgs
    Public Cancel As Boolean
    Public Sub New(Control As System.Windows.Forms.Control)
        MyBase.New(Control)
    End Sub
End Class
