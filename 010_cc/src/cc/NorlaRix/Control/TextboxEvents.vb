' Event arguments for date text input: the base type carries the entered text and whether Enter
' was pressed. The derived type adds Handled and Cancel flags that a handler can set.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace cc.NorlaRix.Control

    Public Class DateInputEventArgs : Inherits EventArgs
        Public Text As String
        ''' <summary>
        ''' Gets an indication whether ENTER key was pressed.
        ''' </summary>
        Public ReadOnly IsEnterPressed As Boolean
        ''' <summary>
        ''' Gets an indication whether SHIFT+ENTER keys were pressed.
        ''' </summary>
        Public ReadOnly IsShiftEnter As Boolean
        Friend Sub New(ByVal Text As String, IsEnterPressed As Boolean)
            Me.Text = Text
            Me.IsEnterPressed = IsEnterPressed
            ' Keyboard state is read when the arguments are constructed. The flag is True only
            ' when Shift is down and neither Ctrl nor Alt is, and it is always False without
            ' Enter.
            Me.IsShiftEnter = IsEnterPressed AndAlso (Global.My.Computer.Keyboard.ShiftKeyDown And Not Global.My.Computer.Keyboard.CtrlKeyDown And Not Global.My.Computer.Keyboard.AltKeyDown)
        End Sub
    End Class
    Public Class DateInputBeforeEventArgs : Inherits DateInputEventArgs
        Public Handled As Boolean
        Public Cancel As Boolean
        Friend Sub New(ByVal Text As String, IsEnterPressed As Boolean)
            MyBase.New(Text, IsEnterPressed)
        End Sub
    End Class

End Namespace
