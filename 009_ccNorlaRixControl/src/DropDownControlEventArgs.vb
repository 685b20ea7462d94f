''' <summary>
''' Pass a drop-down control and its size to handlers. The size is copied when the args are built,
''' so later resizing of the control does not change it.
''' </summary>
Public Class DropDownControlEventArgs : Inherits System.EventArgs
    Public ReadOnly DropDownControl As Windows.Forms.Control
    Public ReadOnly Size As Drawing.Size

    Public Sub New(ByVal Control As Windows.Forms.Control)
        DropDownControl = Control
        If Control IsNot Nothing Then
            Size = Control.Size
        End If
    End Sub
End Class

Public Class DropDownControlBeforeEventArgs : Inherits DropDownControlEventArgs
    ''' <summary>
    ''' These writable fields hide the read-only base fields, so handlers can supply a different
    ''' control or size; the base fields keep the constructor values.
    ''' </summary>
    Public DropDownControl As Windows.Forms.Control
    Public Size As Drawing.Size
    Public Cancel As Boolean

    ''' <summary>
    ''' Leaves the control empty and the size at zero for a handler to fill in.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing)

    End Sub

    Public Sub New(ByVal Control As Windows.Forms.Control)
        MyBase.New(Control)
        DropDownControl = Control
        If Control IsNot Nothing Then
            Size = Control.Size
        End If
    End Sub
End Class
