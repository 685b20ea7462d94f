' Wraps a DotNetBar touch keyboard as a selector control bound to a caller's text box. Fill takes
' the args and binds TextBox and the keyboard layout. SetLocation places the lazily created
' TouchKeyboard either inline at the bottom of the parent form or floating near the cursor. Sent
' keys clear the text box or run DoEnter, then are logged and forwarded to listeners and the args.
' Focus handlers show and hide the keyboard along with the text box and pull focus back when it is
' lost right after being gained.
Imports DevComponents.DotNetBar.Keyboard
Namespace cc.NorlaRix.Control.Metro
#Region "TextKeyboard"
Public Class MetroTextKeyboard
    Inherits DevComponents.DotNetBar.Keyboard.KeyboardControl
    Implements IMetroSelectorControl
    Public Args As MetroKeyboardArgs
    Private mAlignment As MetroKeyboardAlignments
    ''' <summary>
    ''' Size is set before TouchKeyboard is first read, so a touch keyboard created here gets 814 by
    ''' 275 for both its normal and floating size. Reading TouchKeyboard also builds it with layout
    ''' index 1, and this control then shares that keyboard.
    ''' </summary>
    Public Sub Fill(ByVal Args As MetroKeyboardArgs) Implements IMetroSelectorControl.Fill

        Me.Args = Args
        Me.IsTopBarVisible = Args.IsToolbarVisible
        Size = New Size(814, 275)
        TabIndex = 0
        Text = "Keyboard"
        TextBox = Args.TextBox
        If TypeOf Args.Control Is TextControl Then
            CType(Args.Control, TextControl).TextField.IsTouchMode = True
        ElseIf TypeOf Args.Control Is TextField Then
            CType(Args.Control, TextField).IsTouchMode = True
        End If
        Keyboard = TouchKeyboard.KeyboardControl.Keyboard
        Invalidate()
    End Sub

    Public Sub SetLocation()
        If Args Is Nothing Then Exit Sub
        Select Case Args.Alignment
            Case MetroKeyboardAlignments.Top, MetroKeyboardAlignments.topright
                TouchKeyboard.Dock = DockStyle.Top
            Case Else
                TouchKeyboard.Dock = DockStyle.Bottom
        End Select
        ' Full placement runs only when the alignment differs from the last one placed, and the
        ' text box is disabled while the keyboard moves. An unchanged Floating alignment just
        ' repositions and shows the keyboard again.
        If Not mAlignment = Args.Alignment Then
            Args.TextBox.Enabled = False

            mAlignment = Args.Alignment
            Dim f As Form = My.ControlMaster.ParentFormOf(Args.Control)
            If f IsNot Nothing Then
                If Args.Alignment = MetroKeyboardAlignments.Floating Then
                    SetPosition()
                    TouchKeyboard.SetShowTouchKeyboard(Args.Control, TouchKeyboardStyle.Floating)
                ElseIf Args.Alignment = MetroKeyboardAlignments.Emtpy Then
                    TouchKeyboard.SetShowTouchKeyboard(f, TouchKeyboardStyle.Inline)
                    ' Centers horizontally at the bottom of the client area: a 1000 by 600 client
                    ' and an 814 by 275 keyboard give (93, 325).
                    TouchKeyboard.Location = New Point(CInt((f.ClientSize.Width - TouchKeyboard.KeyboardControl.Width) / 2), CInt(f.ClientSize.Height - TouchKeyboard.KeyboardControl.Height))
                Else
                    TouchKeyboard.SetShowTouchKeyboard(f, TouchKeyboardStyle.Inline)
                    TouchKeyboard.Location = New Point(CInt((f.ClientSize.Width - TouchKeyboard.KeyboardControl.Width) / 2), CInt(f.ClientSize.Height - TouchKeyboard.KeyboardControl.Height))
                End If

            End If
            Args.TextBox.Enabled = True
            Args.TextBox.Focus()

        ElseIf Args.Alignment = MetroKeyboardAlignments.Floating Then
            SetPosition()
            TouchKeyboard.ShowKeyboard(My.ControlMaster.ParentFormOf(Args.Control), TouchKeyboardStyle.Floating)
        End If


        Visible = True

        Refresh()
    End Sub
    Private Sub SetPosition()
        ' Starts 20 pixels below the cursor and a third of the keyboard width to its left: cursor
        ' (600, 400) with width 814 gives about (329, 420). The control's position comes from
        ' TextBox but its size comes from Args.Control.
        Dim KeyboardLocation As Point = Cursor.Position

        KeyboardLocation.Y += 20
        KeyboardLocation.X -= TouchKeyboardControl.Width / 3

        Dim ControlRect As Rectangle
        ControlRect.Location = TextBox.PointToScreen(Point.Empty)
        ControlRect.Size = Args.Control.Size
        Dim keyboardRect = New Rectangle(KeyboardLocation, Size)


        ' When the keyboard rectangle overlaps the control vertically, it is moved down to start
        ' at the control's bottom edge.
        If ControlRect.Bottom > KeyboardLocation.Y AndAlso keyboardRect.Bottom >= ControlRect.Top Then
            keyboardRect.Y = ControlRect.Bottom

        End If


        KeyboardLocation = My.ControlMaster.Screens.GetFormLocationOf(keyboardRect)
        TouchKeyboard.FloatingLocation = KeyboardLocation

    End Sub

    Private WithEvents TextBox As System.Windows.Forms.TextBox
    Private WithEvents TouchKeyboardControl As DevComponents.DotNetBar.Keyboard.KeyboardControl
    Private WithEvents mTouchKeyboard As DevComponents.DotNetBar.Keyboard.TouchKeyboard

    ''' <summary>
    ''' Created on first read, so any member that touches TouchKeyboard builds it, including the
    ''' HideKeyboard call made when Visible is set to False.
    ''' </summary>
    Private ReadOnly Property TouchKeyboard As TouchKeyboard
        Get

            If mTouchKeyboard Is Nothing Then
                mTouchKeyboard = New TouchKeyboard()
                TouchKeyboardControl = mTouchKeyboard.KeyboardControl
                TouchKeyboardControl.Keyboard.CurrentLayoutIndex = 1
                mTouchKeyboard.Size = Size
                mTouchKeyboard.FloatingSize = Size
            End If

            Return mTouchKeyboard
        End Get
    End Property
    Public Sub Show()
        Visible = True
    End Sub
    Public Sub Hide()
        Visible = False
    End Sub

    Private mIsVisible As Boolean

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Overloads Property Visible As Boolean
        Get
            Return mIsVisible
        End Get
        Set(value As Boolean)
            mIsVisible = value
            MyBase.Visible = value
            If value Then

            Else
                TouchKeyboard.HideKeyboard()
            End If
        End Set
    End Property

    Private Sub MetroTextKeyboard_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged

    End Sub
    Public Sub SetBackgroundColor(Color As Color)
        ColorTable.BackgroundColor = Color
    End Sub
    Public Sub SetKeysColor(Color As Color)
        ColorTable.KeysColor = Color
    End Sub
    Public Sub SetTextColor(Color As Color)
        ColorTable.TextColor = Color
    End Sub
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property SelectedValue As Object Implements IMetroSelectorControl.SelectedValue
        Get
            Return TextBox.Text
        End Get
        Set(value As Object)
            TextBox.Text = value
        End Set
    End Property


    Private Shared ClearText As String = cc.[To].Language("Leer", "Svuota", "Clear")

    Private Sub mTouchKeyboard_KeySent(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs) Handles mTouchKeyboard.KeySent
        ' "{Clear}" empties the text box, and "{ENTER}" or a null character runs DoEnter. Every
        ' key, handled or not, is then logged, raised as AfterSentKey and passed to the args.
        Select Case e.Key
            Case "{Clear}"
                TextBox.Clear()
            Case "{ENTER}", vbNullChar

                DoEnter()

            Case Else


        End Select
        My.ControlMaster.Log("keySend", e.Key)
        RaiseEvent AfterSentKey(Me, e)
        If Args IsNot Nothing Then Args.doAfterSentKey(Me, e)
    End Sub
    Private LastClickTime As Date
    ''' <summary>
    ''' A press within 500 ms of the last one is dropped. The stamp is set again at the end, so the
    ''' window counts from when the previous Enter finished. OnENTER is true only while
    ''' AfterEnterKey is raised, which makes an unforced MetroKeyboardForm.doClose return early
    ''' during those handlers.
    ''' </summary>
    Public Sub DoEnter()

        If LastClickTime.AddMilliseconds(500) > Now Then
            My.ControlMaster.Log("return")
            Exit Sub
        End If
        LastClickTime = Now

        If Args IsNot Nothing Then
            Args.OnENTER = True

            If Args.NextFocusControl IsNot Nothing Then
                MetroKeyboardArgs.hNextFocusField(Args.NextFocusControl)
            End If
        End If
        Dim e As New DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs("{ENTER}")

        RaiseEvent AfterEnterKey(Me, e)
        If Args IsNot Nothing Then
            Args.OnENTER = False
            Args.doAfterEnterKey(Me, e)
        End If
        LastClickTime = Now
    End Sub


    Public Event AfterSentKey(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs)

    Public Event AfterEnterKey(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs)

    Public ReadOnly Property Control As System.Windows.Forms.Control Implements IMetroSelectorControl.Control
        Get
            Return Me
        End Get
    End Property

    Public Sub SetBaseColor(Color As Color) Implements IMetroSelectorControl.SetBaseColor
        ' Keys take the base color, and the background takes the same color at alpha 200.
        SetBackgroundColor(Color.FromArgb(200, Color))
        SetKeysColor(Color)
    End Sub

    ''' <summary>
    ''' FocusTime marks when the text box gained focus. OnFocus is set while focus is being
    ''' restored, so that refocus does not restart the 500 ms window.
    ''' </summary>
    Private FocusTime As Date, OnFocus As Boolean, HasFocus As Boolean
    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs) Handles TextBox.GotFocus
        If Not OnFocus Then FocusTime = Now
        HasFocus = True
        Visible = True

    End Sub

    Private Sub TextBox_LostFocus(sender As Object, e As EventArgs) Handles TextBox.LostFocus
        HasFocus = False
        Visible = False
        ' The keyboard is hidden first in every case. Losing focus within 500 ms of gaining it
        ' pumps pending events and takes focus back, except when this control sits on a
        ' MetroKeyboardForm.
        If FocusTime.AddMilliseconds(500) > Now Then

            If TypeOf Parent Is MetroKeyboardForm Then Exit Sub


            OnFocus = True
            [Do].Events()
            TextBox.Focus()
            OnFocus = False
        End If
    End Sub

    Private WithEvents TouchKeyboardControlParent As Form

    Private Sub TouchKeyboardControl_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TouchKeyboardControl.ParentChanged

        ' TryCast leaves Nothing when the keyboard control's parent is not a form, and that turns
        ' off the reactivation in TextBox_MouseUp.
        TouchKeyboardControlParent = TryCast(TouchKeyboardControl.Parent, Form)
    End Sub

    Private Sub mTouchKeyboard_SendingKey(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.Keyboard.KeyboardKeyCancelEventArgs) Handles mTouchKeyboard.SendingKey
        Select Case e.Key
            Case "{ENTER}"

                Exit Select
        End Select
    End Sub

    Private Sub TextBox_MouseUp(sender As Object, e As MouseEventArgs) Handles TextBox.MouseUp
        ' When the keyboard's form exists but its control is hidden, a click activates that form.
        ' The text box is disabled around the activation and then refocused.
        If TouchKeyboardControlParent IsNot Nothing AndAlso Not TouchKeyboardControl.Visible Then
            Args.TextBox.Enabled = False
            TouchKeyboardControlParent.Activate()
            Args.TextBox.Enabled = True
            Args.TextBox.Focus()

        End If
    End Sub
End Class
#End Region
End Namespace
