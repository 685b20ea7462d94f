' Event argument types for layout save and restore, cancellable before-notifications, dialog
' results and change notifications. LayoutEventArgs carries the Bag being read or written, plus a
' flag that is True when the Bag is filled from a control and False when it is applied to one. The
' Before variants add a writable Cancel field, which the raiser reads after the event returns.
Imports System.Windows.Forms

Public Class LayoutEventArgs
    Inherits System.EventArgs

    Public ReadOnly IsGetFromControl As Boolean
    Public ReadOnly Bag As cc.NorlaRix.Data.Bag


    Public Sub New(Bag As Data.Bag, IsGetFromControl As Boolean)
        Me.Bag = Bag
        Me.IsGetFromControl = IsGetFromControl
    End Sub
End Class

Public Class LayoutBeforeEventArgs
    Inherits LayoutEventArgs

    Public Cancel As Boolean

    Public Sub New(Bag As Data.Bag, IsGetFromControl As Boolean)
        MyBase.New(Bag, IsGetFromControl)
    End Sub
End Class
Public Class BeforeEventArgs
    Inherits System.EventArgs
    Public Cancel As Boolean

End Class
Public Class AfterDialogResultEventArgs
    Inherits System.EventArgs
    Public ReadOnly DialogResult As System.Windows.Forms.DialogResult
    Public ReadOnly IsOK As Boolean

    Sub New(DialogResult As System.Windows.Forms.DialogResult)
        Me.DialogResult = DialogResult
        ' IsOK is fixed when the object is built, so it always agrees with the read-only
        ' DialogResult.
        IsOK = Me.DialogResult = DialogResult.OK
    End Sub
End Class
Public Class ChangeEventArgs
    Inherits System.EventArgs
    Public ReadOnly IsChanged As Boolean

    Sub New(IsChanged As Boolean)
        Me.IsChanged = IsChanged
    End Sub
End Class
Public Class ChangeBeforeEventArgs
    Inherits ChangeEventArgs
    Public Cancel As Boolean

    Sub New(IsChanged As Boolean)
        MyBase.New(IsChanged)
    End Sub
End Class
