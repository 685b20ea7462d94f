' Stand-in for DevComponents DotNetBar, written for this code base: the on-screen keyboard.
' A KeyboardControl draws the keys of its Keyboard's current layout; a click sends the key to the
' focused control with SendKeys, after a cancellable SendingKey and before KeySent. A TouchKeyboard
' shows a KeyboardControl inside a form (Inline) or in a small window of its own (Floating).
Namespace DevComponents.DotNetBar.Keyboard

    Public Enum TouchKeyboardStyle
        No
        Inline
        Floating
    End Enum

    Public Class KeyboardKeyEventArgs
        Inherits EventArgs
        Public ReadOnly Key As String
        Public Sub New(ByVal Key As String)
            Me.Key = Key
        End Sub
    End Class

    Public Class KeyboardKeyCancelEventArgs
        Inherits KeyboardKeyEventArgs
        Public Cancel As Boolean
        Public Sub New(ByVal Key As String)
            MyBase.New(Key)
        End Sub
    End Class

    ''' <summary>A key: what it shows and what it sends (SendKeys notation, or a {Name} command).</summary>
    Friend Class Key
        Public ReadOnly Caption As String
        Public ReadOnly Info As String
        Public ReadOnly Width As Single
        Public Sub New(ByVal Caption As String, Optional ByVal Info As String = Nothing, Optional ByVal Width As Single = 1)
            Me.Caption = Caption
            Me.Info = If(Info, Caption)
            Me.Width = Width
        End Sub
    End Class

    ''' <summary>Rows of keys.</summary>
    Friend Class KeyboardLayout
        Public ReadOnly Rows As New List(Of List(Of Key))

        Friend Sub AddRow(ByVal Chars As String, ParamArray Extra As Key())
            Dim Row As New List(Of Key)
            For Each c As Char In Chars
                Row.Add(New Key(c.ToString(), If("+^%~(){}[]".IndexOf(c) >= 0, "{" & c & "}", c.ToString())))
            Next
            Row.AddRange(Extra)
            Rows.Add(Row)
        End Sub
    End Class

    ''' <summary>The layouts of a keyboard: 0 digits and signs, 1 letters (shown first), 2 capitals.</summary>
    Public Class Keyboard
        Friend ReadOnly Property Layouts As New List(Of KeyboardLayout)
        Public Property CurrentLayoutIndex As Integer = 1

        Public Sub New()
            Layouts.Add(Letters("1234567890", "!""§$%&/()=", "?+*#'<>@", "\;:_,.-", "abc"))
            Layouts.Add(Letters("1234567890", "qwertzuiop", "asdfghjkl", "yxcvbnm,.-", "ABC"))
            Layouts.Add(Letters("1234567890", "QWERTZUIOP", "ASDFGHJKL", "YXCVBNM;:_", "abc"))
        End Sub

        Private Shared Function Letters(ByVal r0 As String, ByVal r1 As String, ByVal r2 As String, ByVal r3 As String, ByVal Shift As String) As KeyboardLayout
            Dim l As New KeyboardLayout()
            l.AddRow(r0, New Key(ChrW(&H2190), "{BACKSPACE}", 1.5F))
            l.AddRow(r1, New Key(ChrW(&H21B5), "{ENTER}", 1.5F))
            l.AddRow(r2, New Key("Clear", "{Clear}", 1.5F))
            l.AddRow(r3)
            Dim Last As New List(Of Key)
            Last.Add(New Key(Shift, "{Shift}", 1.5F))
            Last.Add(New Key("123", "{Digits}", 1.5F))
            Last.Add(New Key("", " ", 5))
            Last.Add(New Key(ChrW(&H2190), "{LEFT}"))
            Last.Add(New Key(ChrW(&H2192), "{RIGHT}"))
            l.Rows.Add(Last)
            Return l
        End Function

        Friend ReadOnly Property CurrentLayout As KeyboardLayout
            Get
                Return Layouts(Math.Min(Math.Max(CurrentLayoutIndex, 0), Layouts.Count - 1))
            End Get
        End Property
    End Class

    Public Class KeyboardColorTable
        Public Property BackgroundColor As Color = Color.FromArgb(40, 40, 40)
        Public Property KeysColor As Color = Color.FromArgb(70, 70, 70)
        Public Property TextColor As Color = Color.White
    End Class

    ''' <summary>Draws the keys and sends the clicked key to the focused control.</summary>
    Public Class KeyboardControl
        Inherits System.Windows.Forms.Control

        Private Const TopBarHeight As Integer = 20
        Private mKeyboard As New Keyboard()
        Private ReadOnly Areas As New List(Of KeyValuePair(Of Rectangle, Key))

        Public Event SendingKey(ByVal sender As Object, ByVal e As KeyboardKeyCancelEventArgs)
        Public Event KeySent(ByVal sender As Object, ByVal e As KeyboardKeyEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            Size = New Size(740, 250)
        End Sub

        Public ReadOnly Property ColorTable As New KeyboardColorTable()
        Public Property IsTopBarVisible As Boolean = True

        Public Property Keyboard As Keyboard
            Get
                Return mKeyboard
            End Get
            Set(ByVal value As Keyboard)
                mKeyboard = If(value, New Keyboard())
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Using b As New SolidBrush(ColorTable.BackgroundColor)
                e.Graphics.FillRectangle(b, ClientRectangle)
            End Using
            Dim Top As Integer = 0
            If IsTopBarVisible Then
                TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(4, 0, Width - 8, TopBarHeight), ColorTable.TextColor, TextFormatFlags.VerticalCenter)
                Top = TopBarHeight
            End If
            Areas.Clear()
            Dim Rows As List(Of List(Of Key)) = mKeyboard.CurrentLayout.Rows
            If Rows.Count = 0 Then Return
            Dim RowHeight As Integer = Math.Max((Height - Top - 4) \ Rows.Count, 1)
            Dim MaxUnits As Single = 1
            For Each Row As List(Of Key) In Rows
                MaxUnits = Math.Max(MaxUnits, Row.Sum(Function(k) k.Width))
            Next
            Dim Unit As Single = (Width - 4) / MaxUnits
            Using KeyBrush As New SolidBrush(ColorTable.KeysColor)
                For r As Integer = 0 To Rows.Count - 1
                    Dim x As Single = 2
                    For Each k As Key In Rows(r)
                        Dim Area As New Rectangle(CInt(x) + 2, Top + 2 + r * RowHeight + 2, CInt(k.Width * Unit) - 4, RowHeight - 4)
                        e.Graphics.FillRectangle(KeyBrush, Area)
                        TextRenderer.DrawText(e.Graphics, k.Caption, Font, Area, ColorTable.TextColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
                        Areas.Add(New KeyValuePair(Of Rectangle, Key)(Area, k))
                        x += k.Width * Unit
                    Next
                Next
            End Using
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            For Each a As KeyValuePair(Of Rectangle, Key) In Areas
                If a.Key.Contains(e.Location) Then
                    PressKey(a.Value.Info)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>Layout keys switch the layout; other keys go to the focused control.</summary>
        Friend Sub PressKey(ByVal Info As String)
            Select Case Info
                Case "{Shift}"
                    mKeyboard.CurrentLayoutIndex = If(mKeyboard.CurrentLayoutIndex = 1, 2, 1)
                    Invalidate()
                    Return
                Case "{Digits}"
                    mKeyboard.CurrentLayoutIndex = If(mKeyboard.CurrentLayoutIndex = 0, 1, 0)
                    Invalidate()
                    Return
            End Select
            Dim e As New KeyboardKeyCancelEventArgs(Info)
            RaiseEvent SendingKey(Me, e)
            If e.Cancel Then Return
            ' Commands such as {Clear} are for the KeySent handlers only.
            If Info <> "{Clear}" Then Send(Info)
            RaiseEvent KeySent(Me, New KeyboardKeyEventArgs(Info))
        End Sub

        ''' <summary>The control that gets the keys: the one given by the TouchKeyboard, else the
        ''' focused control of this keyboard's form.</summary>
        Friend Target As System.Windows.Forms.Control

        Private Function FocusedControl() As System.Windows.Forms.Control
            Dim c As System.Windows.Forms.Control = Target
            If c Is Nothing OrElse c.IsDisposed Then c = FindForm()
            Do While TypeOf c Is ContainerControl AndAlso DirectCast(c, ContainerControl).ActiveControl IsNot Nothing
                c = DirectCast(c, ContainerControl).ActiveControl
            Loop
            Return c
        End Function

        ''' <summary>Types the key into a text box directly; other controls get it through SendKeys.</summary>
        Private Sub Send(ByVal Info As String)
            Dim c As System.Windows.Forms.Control = FocusedControl()
            Dim t As TextBoxBase = TryCast(c, TextBoxBase)
            If t Is Nothing Then
                If c IsNot Nothing AndAlso Not c.Focused AndAlso c.CanFocus Then c.Focus()
                SendKeys.Send(Info)
                Return
            End If
            If t.ReadOnly AndAlso Info <> "{LEFT}" AndAlso Info <> "{RIGHT}" Then Return
            Select Case Info
                Case "{BACKSPACE}"
                    If t.SelectionLength = 0 AndAlso t.SelectionStart > 0 Then t.Select(t.SelectionStart - 1, 1)
                    t.SelectedText = ""
                Case "{LEFT}"
                    t.Select(Math.Max(t.SelectionStart - 1, 0), 0)
                Case "{RIGHT}"
                    t.Select(Math.Min(t.SelectionStart + t.SelectionLength + 1, t.TextLength), 0)
                Case "{ENTER}"
                    If t.Multiline Then t.SelectedText = vbCrLf
                Case Else
                    If Info.Length = 3 AndAlso Info.StartsWith("{") AndAlso Info.EndsWith("}") Then Info = Info.Substring(1, 1)
                    If Info.Length = 1 Then t.SelectedText = Info Else SendKeys.Send(Info)
            End Select
        End Sub
    End Class

    ''' <summary>Shows a KeyboardControl for the controls it is set on.</summary>
    Public Class TouchKeyboard
        Inherits Component

        Private WithEvents mControl As New KeyboardControl()
        Private mFloating As FloatingForm
        Private mSize As Size = New Size(740, 250)
        Private mLocation As Point
        Private mDock As DockStyle = DockStyle.Bottom
        Private ReadOnly Targets As New Dictionary(Of System.Windows.Forms.Control, TouchKeyboardStyle)

        Public Event SendingKey(ByVal sender As Object, ByVal e As KeyboardKeyCancelEventArgs)
        Public Event KeySent(ByVal sender As Object, ByVal e As KeyboardKeyEventArgs)

        ''' <summary>The window of a floating keyboard; it takes no focus.</summary>
        Private Class FloatingForm
            Inherits Form
            Public Sub New()
                FormBorderStyle = FormBorderStyle.SizableToolWindow
                ShowInTaskbar = False
                TopMost = True
                StartPosition = FormStartPosition.Manual
                ControlBox = False
            End Sub
            Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
                Get
                    Return True
                End Get
            End Property
        End Class

        Public ReadOnly Property KeyboardControl As KeyboardControl
            Get
                Return mControl
            End Get
        End Property

        Public Property FloatingSize As Size = New Size(740, 250)
        Public Property FloatingLocation As Point
        Public Property Style As TouchKeyboardStyle = TouchKeyboardStyle.Floating

        Public Property Size As Size
            Get
                Return mSize
            End Get
            Set(ByVal value As Size)
                mSize = value
                If mFloating Is Nothing OrElse mControl.Parent IsNot mFloating Then mControl.Size = value
            End Set
        End Property

        Public Property Location As Point
            Get
                Return mLocation
            End Get
            Set(ByVal value As Point)
                mLocation = value
                If mControl.Parent IsNot Nothing AndAlso mControl.Parent IsNot mFloating AndAlso mControl.Dock = DockStyle.None Then mControl.Location = value
            End Set
        End Property

        Public Property Dock As DockStyle
            Get
                Return mDock
            End Get
            Set(ByVal value As DockStyle)
                mDock = value
                If mControl.Parent IsNot Nothing AndAlso mControl.Parent IsNot mFloating Then mControl.Dock = value
            End Set
        End Property

        ''' <summary>Shows the keyboard for Control: inside its form, or floating.</summary>
        Public Sub ShowKeyboard(ByVal Control As System.Windows.Forms.Control, ByVal Style As TouchKeyboardStyle)
            If Style = TouchKeyboardStyle.No Then Return
            mControl.Target = If(TypeOf Control Is Form, Control, If(Control Is Nothing, Nothing, Control.FindForm()))
            If Style = TouchKeyboardStyle.Floating Then
                If mFloating Is Nothing OrElse mFloating.IsDisposed Then mFloating = New FloatingForm()
                If mControl.Parent IsNot mFloating Then
                    mControl.Dock = DockStyle.Fill
                    mFloating.Controls.Add(mControl)
                End If
                mFloating.Size = FloatingSize
                mFloating.Location = FloatingLocation
                mControl.Visible = True
                If Not mFloating.Visible Then
                    Dim Owner As Form = If(Control Is Nothing, Nothing, Control.FindForm())
                    If Owner IsNot Nothing AndAlso Owner IsNot mFloating Then mFloating.Show(Owner) Else mFloating.Show()
                    ' The typing goes on in the owner's control.
                    If Owner IsNot Nothing Then Owner.Activate()
                    If Control IsNot Nothing AndAlso Not TypeOf Control Is Form AndAlso Control.CanFocus Then Control.Focus()
                End If
            Else
                Dim Host As System.Windows.Forms.Control = If(TypeOf Control Is Form, Control, If(Control Is Nothing, Nothing, Control.FindForm()))
                If Host Is Nothing Then Return
                If mFloating IsNot Nothing Then mFloating.Hide()
                mControl.Dock = mDock
                mControl.Size = mSize
                If mDock = DockStyle.None Then mControl.Location = mLocation
                If mControl.Parent IsNot Host Then Host.Controls.Add(mControl)
                mControl.Visible = True
                mControl.BringToFront()
            End If
        End Sub

        Public Sub HideKeyboard()
            If mFloating IsNot Nothing AndAlso Not mFloating.IsDisposed Then mFloating.Hide()
            If mControl.Parent IsNot Nothing AndAlso mControl.Parent IsNot mFloating Then mControl.Visible = False
        End Sub

        ''' <summary>Shows the keyboard whenever the focus goes into Control (now, if it is there already).</summary>
        Public Sub SetShowTouchKeyboard(ByVal Control As System.Windows.Forms.Control, ByVal Style As TouchKeyboardStyle)
            If Not Targets.ContainsKey(Control) Then
                AddHandler Control.Enter, AddressOf Target_Enter
                Dim f As Form = TryCast(Control, Form)
                If f IsNot Nothing Then AddHandler f.Activated, AddressOf Target_Enter
            End If
            Targets(Control) = Style
            If TypeOf Control Is Form OrElse Control.ContainsFocus Then ShowKeyboard(Control, Style)
        End Sub

        Private Sub Target_Enter(ByVal sender As Object, ByVal e As EventArgs)
            Dim c As System.Windows.Forms.Control = DirectCast(sender, System.Windows.Forms.Control)
            ShowKeyboard(c, Targets(c))
        End Sub

        Private Sub mControl_SendingKey(ByVal sender As Object, ByVal e As KeyboardKeyCancelEventArgs) Handles mControl.SendingKey
            RaiseEvent SendingKey(Me, e)
        End Sub

        Private Sub mControl_KeySent(ByVal sender As Object, ByVal e As KeyboardKeyEventArgs) Handles mControl.KeySent
            RaiseEvent KeySent(Me, e)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each c As System.Windows.Forms.Control In Targets.Keys
                    RemoveHandler c.Enter, AddressOf Target_Enter
                    Dim f As Form = TryCast(c, Form)
                    If f IsNot Nothing Then RemoveHandler f.Activated, AddressOf Target_Enter
                Next
                Targets.Clear()
                If mFloating IsNot Nothing Then mFloating.Dispose()
                mControl.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
