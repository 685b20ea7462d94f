' Attaches an on-screen keyboard to a text box or other control and shows, positions and hides it
' as focus moves. MetroKeyboardArgs holds one input's settings and creates its keyboard on first
' use. Its text box's focus and mouse events drive it: GotFocus hides every other keyboard, sizes
' and places this one next to the control or in its own floating form, then shows it. LostFocus
' hides it again, and the Before/After events let callers cancel or react. The open floating form,
' the registries of forms and text keyboards, and the open date field are shared by all instances,
' so only one floating form exists at a time.
Namespace cc.NorlaRix.Control.Metro

    Public Class MetroKeyboardArgs
        ''' <summary>
        ''' Shared registries that let GotFocus and hOpenKeyboards hide the keyboards that belong to
        ''' other inputs.
        ''' </summary>
        Private Shared mMetroKeyboardForms As MetroKeyboardForms = New MetroKeyboardForms
        Private Shared mMetroTextKeyBoards As MetroTextKeyboards = New MetroTextKeyboards
        Public ReadOnly Control As System.Windows.Forms.Control
        Public ReadOnly TextBox As System.Windows.Forms.TextBox
        Public ReadOnly KeyboardType As MetroKeyboardTypes

        ''' <summary>
        ''' Hooks the given text box through mTextBox so its focus and mouse events drive the
        ''' keyboard. It also turns on focus highlighting when the control, or the editor of an
        ''' IPanelControl, is a TextBoxDropDown.
        ''' </summary>
        Public Sub New(ByVal Control As System.Windows.Forms.Control, ByVal TextBox As System.Windows.Forms.TextBox, ByVal KeyboardType As MetroKeyboardTypes)
            Me.Control = Control
            Me.TextBox = TextBox
            mTextBox = TextBox
            Me.KeyboardType = KeyboardType

            Dim tb As DevComponents.DotNetBar.Controls.TextBoxDropDown = Nothing
            If TypeOf Me.Control Is IPanelControl Then
                Dim PanelControl As IPanelControl = CType(Control, IPanelControl)
                tb = TryCast(PanelControl.EditorControl, DevComponents.DotNetBar.Controls.TextBoxDropDown)
            Else
                tb = TryCast(Control, DevComponents.DotNetBar.Controls.TextBoxDropDown)
            End If
            If tb IsNot Nothing Then tb.FocusHighlightEnabled = True


        End Sub
        ''' <summary>
        ''' Builds a UserDefined keyboard from the supplied selector and fills it at once with these
        ''' settings. mTextBox is left Nothing, so no text box events are hooked and HideKeyBoard
        ''' hides the control directly.
        ''' </summary>
        Public Sub New(ByVal Control As System.Windows.Forms.Control, ByVal Keyboard As IMetroSelectorControl)
            Me.Control = Control
            mKeyboard = Keyboard
            KeyboardType = MetroKeyboardTypes.UserDefined
            mTextBox = Nothing


            Dim tb As DevComponents.DotNetBar.Controls.TextBoxDropDown = Nothing


            mKeyboard.Fill(Me)


        End Sub
        ''' <summary>
        ''' After Quit, Keyboard returns Nothing and the focus, key and LostFocus handlers return
        ''' early.
        ''' </summary>
        Public Sub Quit()
            mKeyboard = Nothing
            IsQuit = True
        End Sub
        Private IsQuit As Boolean
        ''' <summary>
        ''' Creates the keyboard on first read from KeyboardType and fills it with these settings. A
        ''' UserDefined keyboard is never created here; it only comes from the constructor or the
        ''' setter.
        ''' </summary>
        Public Property Keyboard() As IMetroSelectorControl
            Get
                If IsQuit Then Return Nothing
                If mKeyboard Is Nothing Then
                    Select Case KeyboardType
                        Case MetroKeyboardTypes.Numeric
                            Dim NumberKeyboard As New MetroNumberKeyboard
                            NumberKeyboard.Fill(Me)
                            mKeyboard = NumberKeyboard
                        Case MetroKeyboardTypes.Text
                            Dim TextKeyboard As New MetroTextKeyboard
                            TextKeyboard.Fill(Me)
                            mKeyboard = TextKeyboard
                        Case MetroKeyboardTypes.TextSelector
                            Dim TextSelector As New MetroTreeItemsEditor
                            TextSelector.Fill(Me)
                            mKeyboard = TextSelector
                        Case Else

                    End Select
                End If
                Return mKeyboard

            End Get
            Set(ByVal value As IMetroSelectorControl)
                mKeyboard = value
            End Set
        End Property
        Private mKeyboard As IMetroSelectorControl


        ''' <summary>
        ''' Shared, so a floating keyboard form opened by one input is the one that every instance
        ''' checks, closes or reuses.
        ''' </summary>
        Private WithEvents mTextBox As System.Windows.Forms.TextBox
        Private Shared WithEvents mMetroKeyBoardForm As MetroKeyboardForm
        Private Shared mOpenDateField As DateField
        ''' <summary>
        ''' Unregisters the closed form and clears the shared reference, so the next GotFocus opens
        ''' a new form.
        ''' </summary>
        Private Shared Sub mMetroKeyBoardForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles mMetroKeyBoardForm.FormClosed
            mMetroKeyboardForms.Remove(TryCast(sender, MetroKeyboardForm))
            mMetroKeyBoardForm = Nothing
        End Sub
        ''' <summary>
        ''' A click in a box that already has focus raises no GotFocus, so this reruns the show
        ''' logic when no floating form is open.
        ''' </summary>
        Private Sub mTextBox_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mTextBox.MouseDown
            If mMetroKeyBoardForm Is Nothing Then
                mTextBox_GotFocus(sender, New EventArgs)
            End If
        End Sub

        ''' <summary>
        ''' When a date field opens its popup, every keyboard is hidden and the field is remembered,
        ''' so a later GotFocus can close that popup first.
        ''' </summary>
        Friend Shared Sub hOpenKeyboards(ByVal DateField As DateField, ByVal IsOpen As Boolean)
            If IsOpen Then
                mMetroKeyboardForms.HideAll(Nothing)
                mMetroTextKeyBoards.HideAll(Nothing)
                mOpenDateField = DateField
            Else
                mOpenDateField = Nothing
            End If
        End Sub

        ''' <summary>
        ''' While set, GotFocus does not show the keyboard.
        ''' </summary>
        Friend OnENTER As Boolean

        ''' <summary>
        ''' Lets pending messages run, then focuses the next control. For text-based controls it
        ''' finds the inner TextBox and moves the mouse pointer to that box's top-left screen corner
        ''' during Focus, then puts the pointer back.
        ''' </summary>
        Friend Shared Sub hNextFocusField(ByVal NextFocusControl As System.Windows.Forms.Control)
            cc.Do.Events()

            Dim TextBox As System.Windows.Forms.TextBox = TryCast(NextFocusControl, System.Windows.Forms.TextBox)
            If TypeOf NextFocusControl Is TextControl Then
                TextBox = CType(NextFocusControl, TextControl).TextField.TextBox
            ElseIf TypeOf NextFocusControl Is TextField Then
                TextBox = CType(NextFocusControl, TextField).TextBox
            End If

            If TextBox IsNot Nothing Then
                Dim OldCursorPosition As Point = Cursor.Position
                Cursor.Position = TextBox.PointToScreen(Point.Empty)

                NextFocusControl.Focus()

                Cursor.Position = OldCursorPosition
                ' For multi-line controls, focusing can leave the whole text selected; moving the
                ' selection start past the end puts the caret after the text instead.
                If TypeOf NextFocusControl Is MultiLineControl Then
                    If TextBox.SelectedText.Length = TextBox.Text.Length Then
                        TextBox.SelectionStart = TextBox.Text.Length + 1
                    End If
                End If

            Else

                NextFocusControl.Focus()
            End If
        End Sub

        Private Sub mTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mTextBox.GotFocus
            ' Returns early when OnENTER or IsQuit is set, or when IsDoNotShowKeyboard is set. In
            ' the last case a keyboard that is still visible is hidden first.
            If Not (Not OnENTER AndAlso Not IsQuit) OrElse IsDoNotShowKeyboard Then
                If IsDoNotShowKeyboard AndAlso Keyboard IsNot Nothing Then
                    If Keyboard.Control.Visible Then
                        HideKeyBoard()
                    End If
                End If
                Exit Sub
            End If
            ' If the open floating form already hosts this keyboard, or holds no control, it is
            ' left as it is. A form that holds another keyboard is closed before this one is
            ' shown.
            If mMetroKeyBoardForm IsNot Nothing Then
                If mMetroKeyBoardForm.Control Is Keyboard.Control OrElse mMetroKeyBoardForm.Control Is Nothing Then
                    Exit Sub
                Else
                    mMetroKeyBoardForm.doClose(True)
                    mMetroKeyBoardForm = Nothing

                End If
            End If


            ' Hides every registered form and text keyboard except the one used by this input.
            mMetroKeyboardForms.HideAll(Keyboard)
            mMetroTextKeyBoards.HideAll(Keyboard)


            If mOpenDateField IsNot Nothing Then
                mOpenDateField.ClosePopup()
            End If

            ' The control's direct container, which is not always a Form; later size limits and
            ' positions are measured in its coordinates.
            Dim Form As System.Windows.Forms.Control = Control.Parent

            ' A set PreferedSize replaces the computed size, but is cut down so the keyboard does
            ' not run past the container's right or bottom edge.
            If Not PreferedSize.IsEmpty Then
                Keyboard.Control.Size = PreferedSize
                If Form IsNot Nothing Then
                    If Keyboard.Control.Bounds.Bottom > Form.Height Then
                        Keyboard.Control.Height = Form.Height - Keyboard.Control.Top
                    End If
                    If Keyboard.Control.Bounds.Right > Form.Width Then
                        Keyboard.Control.Width = Form.Width - Keyboard.Control.Left
                    End If
                End If
            Else

                ' For a Numeric keyboard, the square side follows the control's width for Top and
                ' Bottom alignment. For Left and Right the width stays 0, so the side becomes 270.
                ' Example: a 150-wide control gives 270×270, while a 300-wide one gives 300×300.
                Select Case KeyboardType
                    Case MetroKeyboardTypes.Numeric
                        Dim Width As Integer
                        Select Case Alignment
                            Case MetroKeyboardAlignments.Bottom
                                Width = Me.Control.Width
                            Case MetroKeyboardAlignments.Right
                            Case MetroKeyboardAlignments.Top
                                Width = Me.Control.Width
                            Case MetroKeyboardAlignments.Left
                        End Select

                        If Width <= 220 Then
                            Width = 270
                        End If
                        If Width > 0 Then
                            Keyboard.Control.Width = Width
                            Keyboard.Control.Height = Width
                        End If
                    Case MetroKeyboardTypes.Text

                    ' Text keyboards keep their own size.
                    Case MetroKeyboardTypes.TextSelector
                        ' For TextSelector, the size is the free space between the control and the
                        ' container's edge on the aligned side, less a margin of 12 by 8. Example:
                        ' Bottom alignment, client area 800×600, control Left 100 and Bottom 200
                        ' gives 700×400, so the selector is 688×392.
                        Dim Width As Integer, Height As Integer
                        Select Case Alignment
                            Case MetroKeyboardAlignments.Bottom
                                Width = Form.ClientRectangle.Width - Me.Control.Left
                                Height = Form.ClientRectangle.Height - (Me.Control.Bounds.Bottom)
                            Case MetroKeyboardAlignments.Right
                                Width = Form.ClientRectangle.Width - (Me.Control.Bounds.Right)
                                Height = Form.ClientRectangle.Height - (Me.Control.Bounds.Top)
                            Case MetroKeyboardAlignments.Top
                                Width = Form.ClientRectangle.Width - Me.Control.Left
                                Height = Me.Control.Top
                            Case MetroKeyboardAlignments.Left
                                Width = Me.Control.Left
                                Height = Form.ClientRectangle.Height - (Me.Control.Bounds.Top)

                            Case Else

                        End Select

                        If Width > 0 Then Keyboard.Control.Width = Width - 12 : Keyboard.Control.Height = Height - 8

                    Case Else

                End Select
            End If
            Select Case KeyboardType
                Case MetroKeyboardTypes.Text

                    ' Text keyboards are registered so that later focus changes can hide them, and
                    ' they position themselves through SetLocation rather than by the alignment
                    ' below.
                    Dim MetroTextKeyboard As NorlaRix.Control.Metro.MetroTextKeyboard = CType(Keyboard.Control, Global.cc.NorlaRix.Control.Metro.MetroTextKeyboard)
                    mMetroTextKeyBoards.AddKeyboard(MetroTextKeyboard)
                    MetroTextKeyboard.SetLocation()
                Case MetroKeyboardTypes.Numeric, MetroKeyboardTypes.TextSelector
                    ' Numeric and TextSelector keyboards go into the control's container, so p is
                    ' in that container's coordinates. They sit 6 pixels from the control on the
                    ' aligned side.
                    Keyboard.Control.Parent = Form

                    Dim Gap As Integer = 6
                    Dim p As New Point
                    Select Case Alignment

                        Case MetroKeyboardAlignments.Bottom
                            p.X = Control.Left
                            p.Y = Control.Top + Control.Height + Gap
                        Case MetroKeyboardAlignments.Right
                            p.X = Control.Left + Control.Width + Gap
                            p.Y = Control.Top

                        Case MetroKeyboardAlignments.Top
                            p.X = Control.Left
                            p.Y = Control.Top - (Keyboard.Control.Height) - Gap
                        Case MetroKeyboardAlignments.Left
                            p.X = Control.Left - Keyboard.Control.Width - Gap
                            p.Y = Control.Top
                    End Select
                    Dim FindForm As System.Windows.Forms.Control = Me.Control.Parent
                    If FindForm IsNot Nothing Then

                        ' Moves the keyboard into its own floating form when the alignment is
                        ' Floating, or when the keyboard is taller or wider than the container.
                        If Not (Alignment <> MetroKeyboardAlignments.Floating AndAlso Keyboard.Control.Height <= FindForm.Height) OrElse Keyboard.Control.Width > FindForm.Width Then
                            ' Stops this box's LostFocus from hiding the keyboard when focus moves
                            ' into the floating form. HideKeyBoard clears it again.
                            IsDoNotHideKeyboard = True
                            Dim KeyboardForm As New MetroKeyboardForm
                            mMetroKeyBoardForm = KeyboardForm

                            Keyboard.Control.Parent = KeyboardForm
                            Keyboard.Control.Location = New Point(0, 0)
                            ' p is in the container's coordinates, so it is converted to screen
                            ' coordinates for the top-level form.
                            KeyboardForm.Location = FindForm.PointToScreen(p)
                            KeyboardForm.Args = Me
                            Keyboard.Control.Name = "Keyi1"
                            KeyboardForm.Show(My.ControlMaster.ParentFormOf(Me.Control))
                            KeyboardForm.BringToFront()
                            mMetroKeyboardForms.AddKeyboard(KeyboardForm)
                        Else
                            ' A Form's client size is used instead of its outer size. The position
                            ' is then pulled back so the keyboard stays inside with a 2-pixel
                            ' margin. Example: a parent 400 high, a keyboard 270 high and p.Y of
                            ' 200 give 470 > 400, so p.Y becomes 128.
                            Dim ParentHeight As Integer = Me.Control.Parent.Height
                            Dim ParentWidth As Integer = Me.Control.Parent.Width
                            If TypeOf Me.Control.Parent Is System.Windows.Forms.Form Then
                                ParentHeight = CType(Me.Control.Parent, System.Windows.Forms.Form).ClientSize.Height
                                ParentWidth = CType(Me.Control.Parent, System.Windows.Forms.Form).ClientSize.Width
                            End If

                            If p.Y + Keyboard.Control.Height > ParentHeight Then
                                p.Y = ParentHeight - Keyboard.Control.Height - 2
                            End If
                            If p.X + Keyboard.Control.Width > ParentWidth Then
                                p.X = ParentWidth - Keyboard.Control.Width - 2
                            End If

                            Keyboard.Control.Location = p

                        End If
                    End If
                Case Else

            End Select
            ' Selects the text, then raises BeforeShowKeyboard. If a handler cancels, the keyboard
            ' is hidden instead of shown.
            mTextBox.SelectAll()
            Dim BeforeEventArgs As New BeforeEventArgs
            RaiseEvent BeforeShowKeyboard(Me, BeforeEventArgs)
            If Not BeforeEventArgs.Cancel Then
                Keyboard.Control.Visible = True
                Keyboard.Control.BringToFront()
                RaiseEvent AfterShowKeyboard(Me, BeforeEventArgs)
            Else
                HideKeyBoard()
            End If
        End Sub
        Public Event BeforeShowKeyboard(ByVal sender As Object, ByVal e As BeforeEventArgs)
        Public Event AfterShowKeyboard(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' Clears IsDoNotHideKeyboard so that LostFocus is not blocked. When a text box is attached
        ''' and the keyboard is visible, it hides through LostFocus so the hide events are raised;
        ''' otherwise it hides the control directly.
        ''' </summary>
        Public Sub HideKeyBoard()
            IsDoNotHideKeyboard = False
            If Keyboard.Control.Visible AndAlso mTextBox IsNot Nothing Then
                mTextBox_LostFocus(mTextBox, New EventArgs)
            Else
                Keyboard.Control.Hide()
            End If
        End Sub
        ''' <summary>
        ''' Closes the shared floating form, if one is open, and drops the reference.
        ''' </summary>
        Public Shared Sub HideKeyBoardForm()
            If mMetroKeyBoardForm IsNot Nothing Then
                mMetroKeyBoardForm.doClose(False)
                mMetroKeyBoardForm = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Raises BeforeHideKeyboard, and hides only if no handler cancels.
        ''' </summary>
        Private Sub mTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mTextBox.LostFocus
            If IsDoNotHideKeyboard OrElse IsQuit Then Exit Sub

            Dim BeforeEventArgs As New BeforeEventArgs
            RaiseEvent BeforeHideKeyboard(Me, BeforeEventArgs)
            If Not BeforeEventArgs.Cancel Then
                Select Case KeyboardType
                    Case MetroKeyboardTypes.Numeric
                        Keyboard.Control.Visible = False
                    Case MetroKeyboardTypes.Text
                        If TypeOf Keyboard Is NorlaRix.Control.Metro.MetroTextKeyboard Then
                            CType(Keyboard, Global.cc.NorlaRix.Control.Metro.MetroTextKeyboard).Hide()
                        Else
                            Keyboard.Control.Visible = False
                        End If
                    ' TextSelector and UserDefined keyboards stay open while a control inside them
                    ' is active; focus is then handed back to the text box.
                    Case Else
                        If My.ControlMaster.GetActiveControlOn(Keyboard.Control) Is Nothing Then
                            Keyboard.Control.Visible = False
                        Else
                            mTextBox.Focus()
                        End If
                End Select

                RaiseEvent AfterHideKeyboard(Me, BeforeEventArgs)
            End If

        End Sub
        Public Event BeforeHideKeyboard(ByVal sender As Object, ByVal e As BeforeEventArgs)
        Public Event AfterHideKeyboard(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Forwards a key from the keyboard to AfterSentKey subscribers unless this instance has
        ''' quit. Any exception a handler throws is reported through cc.Do.Msg and not passed to the
        ''' caller.
        ''' </summary>
        Public Sub doAfterSentKey(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs)
            Try
                If IsQuit Then Exit Sub
                RaiseEvent AfterSentKey(sender, e)
            Catch ex As Exception
                cc.Do.Msg("MetroKeyboardArgs.doAfterSentKey", ex)
            End Try
        End Sub
        ''' <summary>
        ''' Same as doAfterSentKey, for the Enter key through AfterEnterKey.
        ''' </summary>
        Public Sub doAfterEnterKey(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs)
            Try
                If IsQuit Then Exit Sub
                RaiseEvent AfterEnterKey(sender, e)
            Catch ex As Exception
                cc.Do.Msg("MetroKeyboardArgs.doAfterEnterKey", ex)
            End Try
        End Sub
        Public Event AfterSentKey(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs)
        Public Event AfterEnterKey(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs)
        Public Property NextFocusControl As System.Windows.Forms.Control
        ''' <summary>
        ''' Chooses the side the keyboard opens on. Floating always uses a separate form.
        ''' </summary>
        Public Alignment As MetroKeyboardAlignments
        Public IsDecimals As Boolean
        Public IsEnterKey As Boolean = True
        Public IsToolbarVisible As Boolean
        ''' <summary>
        ''' When set, GotFocus never shows the keyboard and hides one that is visible.
        ''' </summary>
        Public IsDoNotShowKeyboard As Boolean
        Public IsDoNotHideKeyboard As Boolean
        ''' <summary>
        ''' An empty size means the size is computed from KeyboardType and Alignment.
        ''' </summary>
        Public PreferedSize As Size
        Friend IsOnKeyBoardForm As Boolean
    End Class

    ''' <summary>
    ''' Each form is added once and removed when it closes. HideAll(Nothing) hides all of them.
    ''' </summary>
    Friend Class MetroKeyboardForms
        Inherits System.Collections.Generic.List(Of MetroKeyboardForm)
        ''' <summary>
        ''' Adding a form that is already in the list does nothing.
        ''' </summary>
        Public Sub AddKeyboard(ByVal MetroKeyboardForm As MetroKeyboardForm)

            If Not Me.Contains(MetroKeyboardForm) Then
                Me.Add(MetroKeyboardForm)
            End If
        End Sub
        ''' <summary>
        ''' Hides every registered form except the one that hosts the given keyboard's control.
        ''' Passing Nothing matches no form.
        ''' </summary>
        Public Sub HideAll(ByVal Keyboard As IMetroSelectorControl)
            Dim FormKeyBoard As MetroKeyboardForm = Nothing
            If Keyboard IsNot Nothing Then FormKeyBoard = TryCast(Keyboard.Control.Parent, MetroKeyboardForm)
            For Each b As MetroKeyboardForm In Me
                If b IsNot FormKeyBoard Then
                    b.Hide()
                End If


            Next
        End Sub
    End Class

    ''' <summary>
    ''' Registry of text keyboards, added once each on show, so they can be hidden together.
    ''' </summary>
    Friend Class MetroTextKeyboards
        Inherits System.Collections.Generic.List(Of MetroTextKeyboard)
        Public Sub AddKeyboard(ByVal MetroTextKeyboard As MetroTextKeyboard)

            If Not Me.Contains(MetroTextKeyboard) Then
                Me.Add(MetroTextKeyboard)
            End If
        End Sub
        ''' <summary>
        ''' Hides every registered text keyboard except the given keyboard's own control, or all of
        ''' them when Keyboard is Nothing.
        ''' </summary>
        Public Sub HideAll(ByVal Keyboard As IMetroSelectorControl)
            Dim TextKeyBoard As MetroTextKeyboard = Nothing
            If Keyboard IsNot Nothing Then TextKeyBoard = TryCast(Keyboard.Control, MetroTextKeyboard)
            For Each b As MetroTextKeyboard In Me
                If b IsNot TextKeyBoard Then
                    b.Hide()
                End If

            Next
        End Sub
    End Class


End Namespace
