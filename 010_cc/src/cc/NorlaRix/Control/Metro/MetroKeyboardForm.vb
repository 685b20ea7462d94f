' Hosts a keyboard in a separate form that mirrors a caller's text box. Setting Args wires up the
' source text box and keyboard and copies their text and selection into the form's own TextBox.
' Typing in the copy is pushed back to the source, and a mouse-up on the source pulls its state
' forward. The form closes itself through doClose when the hosted control loses focus, the form
' deactivates, the keyboard hides or Enter is handled.
Namespace cc.NorlaRix.Control.Metro
Class MetroKeyboardForm
    Friend WithEvents Control As System.Windows.Forms.Control
    Friend WithEvents ControlTextBox As TextBox
    Friend WithEvents KeyboardControl As System.Windows.Forms.Control
    Private WithEvents mArgs As MetroKeyboardArgs

    ''' <summary>
    ''' A non-null value points the WithEvents fields at the new text box and keyboard so their
    ''' handlers start firing, and marks the args as shown on this form.
    ''' </summary>
    Public Property Args As MetroKeyboardArgs
        Get
            Return mArgs
        End Get
        Set(value As MetroKeyboardArgs)
            mArgs = value

            If value IsNot Nothing Then
                ControlTextBox = value.TextBox
                KeyboardControl = value.Keyboard.Control

                SyncTextBoxes(value.TextBox, TextBox)
                value.IsOnKeyBoardForm = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' OnSync stops re-entry: writing ToTextBox.Text raises TextChanged, whose handler would
    ''' otherwise sync straight back the other way.
    ''' </summary>
    Private Sub SyncTextBoxes(ByVal OfTextBox As TextBox, ByVal ToTextBox As TextBox)
        If OnSync Then Exit Sub
        OnSync = True
        ToTextBox.Text = OfTextBox.Text
        ToTextBox.SelectionStart = OfTextBox.SelectionStart
        ToTextBox.SelectionLength = OfTextBox.SelectionLength
        OnSync = False
    End Sub
    Private Sub Control_LostFocus(sender As Object, e As EventArgs) Handles Control.LostFocus
        doClose()
    End Sub

    ''' <summary>
    ''' A mouse-down on the hosted control sets IsOnControlDown, so the one Deactivate that follows
    ''' it is ignored instead of closing the form.
    ''' </summary>
    Private Sub MetroKeyboardForm_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        If IsOnControlDown Then
            IsOnControlDown = False
        Else
            doClose()
        End If
    End Sub

    Private Sub Control_MouseDown(sender As Object, e As MouseEventArgs) Handles Control.MouseDown
        IsOnControlDown = True
    End Sub

    Private Sub Control_Resize(sender As Object, e As EventArgs) Handles Control.Resize
        Size = Control.Size
    End Sub

    Private OnSync As Boolean
    Friend IsShown As Boolean
    Private IsOnControlDown As Boolean
    ''' <summary>
    ''' Without ForceIt, calls before Shown or while the args report an Enter in progress return
    ''' early. Removing Control from its parent first keeps it from being disposed along with the
    ''' form.
    ''' </summary>
    Friend Sub doClose(Optional ByVal ForceIt As Boolean = False)

        If Not ForceIt Then
            If Not IsShown Then Exit Sub
            If Args IsNot Nothing Then If Args.OnENTER Then Exit Sub
        End If
        IsShown = False
        If Args IsNot Nothing Then
            Args.IsOnKeyBoardForm = False
            Args.IsDoNotHideKeyboard = False
            Args = Nothing
            ControlTextBox = Nothing
            KeyboardControl = Nothing
        End If
        If Control IsNot Nothing Then
            Control.Parent = Nothing
            Control = Nothing
        End If
        Close()
        Dispose()
    End Sub

    Private Sub Args_AfterEnterKey(sender As Object, e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs) Handles mArgs.AfterEnterKey
        If mArgs IsNot Nothing Then
            ' NextFocusControl is read before doClose because doClose sets Args to Nothing.
            Dim nextcontrol As System.Windows.Forms.Control = Args.NextFocusControl

            doClose()

            If nextcontrol IsNot Nothing Then
                nextcontrol.Focus()
            End If
        End If
    End Sub
    Private Sub Args_AfterHideKeyboard(sender As Object, e As EventArgs) Handles mArgs.AfterHideKeyboard

        If Not IsDisposed Then doClose()
    End Sub

    Private Sub MetroKeyboardForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        IsShown = True

    End Sub

    Private Sub ControlTextBox_TextChanged(sender As Object, e As EventArgs) Handles ControlTextBox.TextChanged
        ' Only an emptied source is mirrored here; other source edits reach the copy through
        ' SyncTextBoxes.
        If ControlTextBox.Text = String.Empty Then TextBox.Clear()
    End Sub

    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles TextBox.TextChanged
        If OnSync Then Exit Sub
        SyncTextBoxes(TextBox, ControlTextBox)
    End Sub

    Private Sub ControlTextBox_MouseUp(sender As Object, e As MouseEventArgs) Handles ControlTextBox.MouseUp
        SyncTextBoxes(ControlTextBox, TextBox)
    End Sub

    Private Sub KeyboardControl_VisibleChanged(sender As Object, e As EventArgs) Handles KeyboardControl.VisibleChanged
        If Not KeyboardControl.Visible Then
            ' Hiding the keyboard hides this form but does not close it.
            Visible = False

        End If
    End Sub
    Private Sub MetroKeyboardForm_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' The added control becomes the hosted Control and sets the form size; the TextBox goes
        ' behind it and takes focus so keys land in the copy.
        Size = e.Control.Size
        Me.Control = e.Control
        TextBox.SendToBack()
        TextBox.Visible = True
        TextBox.Focus()
    End Sub

End Class
End Namespace
