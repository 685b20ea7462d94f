''' <summary>
''' Carry an auto-complete string list to event handlers; the Before variant adds a writable Cancel
''' flag that handlers can set for the raiser to read afterwards.
''' </summary>
Public Class AutoCompleteEventArgs : Inherits System.EventArgs
    Public ReadOnly List As System.Windows.Forms.AutoCompleteStringCollection
    Public Sub New(ByVal List As System.Windows.Forms.AutoCompleteStringCollection)
        Me.List = List
    End Sub
End Class

Public Class AutoCompleteBeforeEventArgs : Inherits AutoCompleteEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal List As System.Windows.Forms.AutoCompleteStringCollection)
        MyBase.New(List)
    End Sub
End Class
