' Stand-in for DevComponents DotNetBar, written for this code base: the input controls
' (DevComponents.Editors and TextBoxDropDown). Each is a text box with a row of small buttons on the
' right (clear, custom, drop-down, free text) that raise their events; the date input opens a
' MonthCalendar, the drop-down text box its DropDownControl.
Namespace DevComponents.Editors

    ''' <summary>An entry of a combo box list; shows its Text.</summary>
    Public Class ComboItem
        Inherits Component

        Public Property Text As String = ""
        Public Property Value As Object
        Public Property Image As Image
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal Text As String)
            Me.Text = Text
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>Settings of one button of an input control.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class InputButtonSettings
        Private mVisible As Boolean
        Private mEnabled As Boolean = True
        Private mChecked As Boolean
        Private mText As String = ""
        Private mImage As Image
        Private mTooltip As String = ""
        Friend Event Changed As EventHandler

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                mEnabled = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return mChecked
            End Get
            Set(ByVal value As Boolean)
                mChecked = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Text As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = If(value, "")
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return mImage
            End Get
            Set(ByVal value As Image)
                mImage = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return mTooltip
            End Get
            Set(ByVal value As String)
                mTooltip = If(value, "")
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DisplayPosition As Integer
        Public Property Shortcut As DotNetBar.eShortcut
    End Class

    ''' <summary>A text box with a row of buttons on the right; base of the input controls.</summary>
    <ToolboxItem(False)>
    Public Class InputControlBase
        Inherits ContainerControl
        Implements ISupportInitialize

        Friend WithEvents Box As New DotNetBar.Controls.TextBoxX()
        Private ReadOnly Buttons As New FlowLayoutPanel()
        Private ReadOnly Settings As New List(Of KeyValuePair(Of InputButtonSettings, Button))

        Public Event ButtonClearClick As CancelEventHandler
        Public Event ButtonCustomClick As EventHandler
        Public Event ButtonCustom2Click As EventHandler

        Public Sub New()
            Box.BorderStyle = BorderStyle.None
            Box.Dock = DockStyle.Fill
            Buttons.Dock = DockStyle.Right
            Buttons.AutoSize = True
            Buttons.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Buttons.WrapContents = False
            Buttons.Margin = New Padding(0)
            Buttons.Padding = New Padding(0)
            Controls.Add(Box)
            Controls.Add(Buttons)
            Padding = New Padding(2)
            BackColor = SystemColors.Window
            SetStyle(ControlStyles.ResizeRedraw, True)
            Size = New Size(120, 22)
            AddButton(ButtonCustom2, "…", Sub() RaiseEvent ButtonCustom2Click(Me, EventArgs.Empty))
            AddButton(ButtonCustom, "…", Sub() RaiseEvent ButtonCustomClick(Me, EventArgs.Empty))
            AddButton(ButtonClear, ChrW(&HD7), AddressOf DoClear)
            AddButton(ButtonDropDown, ChrW(&H25BE), AddressOf DoDropDown)
        End Sub

        Public ReadOnly Property ButtonClear As New InputButtonSettings
        Public ReadOnly Property ButtonCustom As New InputButtonSettings
        Public ReadOnly Property ButtonCustom2 As New InputButtonSettings
        Public ReadOnly Property ButtonDropDown As New InputButtonSettings
        Public ReadOnly Property BackgroundStyle As New DotNetBar.ElementStyle
        Public Property Style As DotNetBar.eDotNetBarStyle
        Public Property LicenseKey As String = ""
        Public Property FocusHighlightEnabled As Boolean

        Public Property WatermarkText As String
            Get
                Return Box.WatermarkText
            End Get
            Set(ByVal value As String)
                Box.WatermarkText = value
            End Set
        End Property

        ''' <summary>Adds a small button shown while its settings are Visible.</summary>
        Protected Sub AddButton(ByVal s As InputButtonSettings, ByVal Caption As String, ByVal Click As Action)
            Dim b As New Button()
            b.FlatStyle = FlatStyle.Flat
            b.FlatAppearance.BorderSize = 0
            b.Size = New Size(18, 18)
            b.Margin = New Padding(0)
            b.TabStop = False
            b.Tag = Caption
            AddHandler b.Click, Sub() If s.Enabled Then Click()
            Buttons.Controls.Add(b)
            Buttons.Controls.SetChildIndex(b, 0)
            Settings.Add(New KeyValuePair(Of InputButtonSettings, Button)(s, b))
            AddHandler s.Changed, Sub() ShowButton(s, b)
            ShowButton(s, b)
        End Sub

        Private Sub ShowButton(ByVal s As InputButtonSettings, ByVal b As Button)
            b.Visible = s.Visible
            b.Enabled = s.Enabled
            b.Image = s.Image
            b.Text = If(s.Image Is Nothing, If(s.Text <> "", s.Text, CStr(b.Tag)), "")
            b.FlatAppearance.BorderSize = If(s.Checked, 1, 0)
            DotNetBar.Markup.Tips.SetToolTip(b, If(s.Tooltip = "", Nothing, s.Tooltip))
        End Sub

        Private Sub DoClear()
            Dim e As New CancelEventArgs()
            RaiseEvent ButtonClearClick(Me, e)
            If Not e.Cancel Then OnClear()
        End Sub

        Private Sub DoDropDown()
            OnDropDown()
        End Sub

        ''' <summary>What the clear button does when not cancelled.</summary>
        Protected Overridable Sub OnClear()
            Box.Clear()
        End Sub

        ''' <summary>What the drop-down button does.</summary>
        Protected Overridable Sub OnDropDown()
        End Sub

        ''' <summary>Shows Content in a drop-down under the control.</summary>
        Protected Function ShowDropDown(ByVal Content As Control) As ToolStripDropDown
            Dim d As New ToolStripDropDown()
            d.Padding = New Padding(0)
            Dim h As New ToolStripControlHost(Content)
            h.Margin = New Padding(0)
            h.Padding = New Padding(0)
            d.Items.Add(h)
            ' The content is taken out again when the drop-down closes (a disposed host would dispose
            ' it), so it can be shown once more.
            AddHandler d.Closed, Sub() If Content.Parent IsNot Nothing Then Content.Parent.Controls.Remove(Content)
            d.Show(Me, New Point(0, Height))
            Return d
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, If(Focused OrElse ContainsFocus, SystemColors.Highlight, SystemColors.ControlDark), ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            BackColor = If(Enabled, SystemColors.Window, SystemColors.Control)
            Box.BackColor = BackColor
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If Not Box.Focused Then Box.Focus()
        End Sub

        Private Sub Box_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Box.Enter
            If FocusHighlightEnabled Then Box.BackColor = Color.FromArgb(255, 255, 213)
            Invalidate()
        End Sub

        Private Sub Box_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Box.Leave
            Box.BackColor = BackColor
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A number input: Value between MinValue and MaxValue; empty after Clear.</summary>
    Public Class DoubleInput
        Inherits InputControlBase

        Private mValue As Double
        Private mIsEmpty As Boolean

        Public Event ValueChanged As EventHandler

        Public Sub New()
            Box.TextAlign = HorizontalAlignment.Right
            ShowValue()
        End Sub

        Public Property MinValue As Double = Double.MinValue
        Public Property MaxValue As Double = Double.MaxValue

        Public Property Value As Double
            Get
                Return mValue
            End Get
            Set(ByVal value As Double)
                value = Math.Min(Math.Max(value, MinValue), MaxValue)
                Dim Changed As Boolean = value <> mValue OrElse mIsEmpty
                mValue = value
                mIsEmpty = False
                ShowValue()
                If Changed Then OnValueChanged(EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return mIsEmpty
            End Get
        End Property

        Protected Overridable Sub OnValueChanged(ByVal e As EventArgs)
            RaiseEvent ValueChanged(Me, e)
        End Sub

        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
                ReadText()
            End Set
        End Property

        Private Sub ShowValue()
            Box.Text = If(mIsEmpty, "", mValue.ToString())
        End Sub

        Private Sub ReadText()
            Dim d As Double
            If Box.Text.Trim() = "" Then
                SetEmpty()
            ElseIf Double.TryParse(Box.Text, d) Then
                Value = d
            Else
                ShowValue()
            End If
        End Sub

        Protected Overrides Sub OnClear()
            SetEmpty()
        End Sub

        Private Sub SetEmpty()
            Dim Changed As Boolean = Not mIsEmpty
            mIsEmpty = True
            ShowValue()
            If Changed Then OnValueChanged(EventArgs.Empty)
        End Sub

        Private Sub Box_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Box.Leave
            ReadText()
        End Sub
    End Class

End Namespace

Namespace DevComponents.Editors.DateTimeAdv

    ''' <summary>Settings of the drop-down calendar of a DateTimeInput.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class MonthCalendarItem
        Public Property AnnuallyMarkedDates As Date() = New Date() {}
        Public Property MarkedDates As Date() = New Date() {}
        Public Property MonthlyMarkedDates As Date() = New Date() {}
        Public Property WeeklyMarkedDays As DayOfWeek() = New DayOfWeek() {}
        Public ReadOnly Property BackgroundStyle As New DotNetBar.ElementStyle
        Public ReadOnly Property CommandsBackgroundStyle As New DotNetBar.ElementStyle
        Public ReadOnly Property NavigationBackgroundStyle As New DotNetBar.ElementStyle
        Public Property DisplayMonth As Date = Date.Today
        Public Property FirstDayOfWeek As DayOfWeek = DayOfWeek.Monday
        Public Property TodayButtonVisible As Boolean
        Public Property ClearButtonVisible As Boolean
        Public Property CalendarDimensions As New Size(1, 1)
    End Class

    ''' <summary>A date/time input: the text box shows Value in Format; the drop-down button opens a
    ''' calendar, the clear button empties it; in free text mode the text is read as typed.</summary>
    Public Class DateTimeInput
        Inherits InputControlBase

        Private mValue As Date = Date.MinValue
        Private mFormat As eDateTimePickerFormat = eDateTimePickerFormat.Short
        Private mCustomFormat As String = ""
        Private mAlignment As eHorizontalAlignment
        Private mPopup As ToolStripDropDown

        Public Event ValueChanged As EventHandler
        Public Event ButtonFreeTextClick As CancelEventHandler

        Public Sub New()
            ButtonDropDown.Visible = True
            AddButton(ButtonFreeText, "T", AddressOf DoFreeText)
        End Sub

        Public ReadOnly Property ButtonFreeText As New InputButtonSettings
        Public ReadOnly Property MonthCalendar As New MonthCalendarItem
        Public Property MinDate As Date = New Date(1753, 1, 1)
        Public Property MaxDate As Date = New Date(9998, 12, 31)
        Public Property ShowCheckBox As Boolean
        Public Property Checked As Boolean = True
        Public Property LockUpdateChecked As Boolean
        Public Property FreeTextEntryMode As Boolean
        Public Property DefaultInputValues As Boolean = True

        Public Property Format As eDateTimePickerFormat
            Get
                Return mFormat
            End Get
            Set(ByVal value As eDateTimePickerFormat)
                mFormat = value
                ShowValue()
            End Set
        End Property

        Public Property CustomFormat As String
            Get
                Return mCustomFormat
            End Get
            Set(ByVal value As String)
                mCustomFormat = If(value, "")
                ShowValue()
            End Set
        End Property

        Public Property InputHorizontalAlignment As eHorizontalAlignment
            Get
                Return mAlignment
            End Get
            Set(ByVal value As eHorizontalAlignment)
                mAlignment = value
                Box.TextAlign = If(value = eHorizontalAlignment.Center, HorizontalAlignment.Center, If(value = eHorizontalAlignment.Right, HorizontalAlignment.Right, HorizontalAlignment.Left))
            End Set
        End Property

        ''' <summary>The date; Date.MinValue is the empty value. A time alone keeps its time on MinDate.</summary>
        Public Property Value As Date
            Get
                Return mValue
            End Get
            Set(ByVal value As Date)
                If value <> Date.MinValue Then
                    If value < MinDate Then value = MinDate.Date.Add(value.TimeOfDay)
                    If value > MaxDate Then value = MaxDate
                End If
                Dim Changed As Boolean = value <> mValue
                mValue = value
                ShowValue()
                If Changed Then OnValueChanged(EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return mValue = Date.MinValue
            End Get
        End Property

        Public Property IsPopupCalendarOpen As Boolean
            Get
                Return mPopup IsNot Nothing AndAlso mPopup.Visible
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso Not IsPopupCalendarOpen Then OnDropDown()
                If Not value AndAlso IsPopupCalendarOpen Then mPopup.Close()
            End Set
        End Property

        Protected Overridable Sub OnValueChanged(ByVal e As EventArgs)
            RaiseEvent ValueChanged(Me, e)
        End Sub

        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        ''' <summary>The text box that takes typed text in free text mode.</summary>
        Public Function GetFreeTextBox() As Control
            Return Box
        End Function

        Private Function FormatString() As String
            Select Case mFormat
                Case eDateTimePickerFormat.Long : Return "D"
                Case eDateTimePickerFormat.Time, eDateTimePickerFormat.LongTime : Return "T"
                Case eDateTimePickerFormat.ShortTime : Return "t"
                Case eDateTimePickerFormat.Custom : Return If(mCustomFormat = "", "d", mCustomFormat)
                Case Else : Return "d"
            End Select
        End Function

        Private Sub ShowValue()
            Box.Text = If(IsEmpty, "", mValue.ToString(FormatString()))
        End Sub

        ''' <summary>Reads the typed text as the value when the box is left.</summary>
        Private Sub Box_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Box.Leave
            Dim d As Date
            If Box.Text.Trim() = "" Then
                Value = Date.MinValue
            ElseIf Date.TryParse(Box.Text, d) Then
                If mFormat = eDateTimePickerFormat.ShortTime OrElse mFormat = eDateTimePickerFormat.LongTime OrElse mFormat = eDateTimePickerFormat.Time Then
                    d = If(IsEmpty, Date.Today, mValue.Date).Add(d.TimeOfDay)
                End If
                Value = d
            ElseIf Not FreeTextEntryMode Then
                ShowValue()
            End If
        End Sub

        Protected Overrides Sub OnClear()
            Value = Date.MinValue
        End Sub

        Private Sub DoFreeText()
            Dim e As New CancelEventArgs()
            RaiseEvent ButtonFreeTextClick(Me, e)
            If Not e.Cancel Then
                ButtonFreeText.Checked = Not ButtonFreeText.Checked
                FreeTextEntryMode = ButtonFreeText.Checked
            End If
        End Sub

        ''' <summary>Opens a calendar; a chosen day becomes the value.</summary>
        Protected Overrides Sub OnDropDown()
            Dim c As New System.Windows.Forms.MonthCalendar()
            c.MaxSelectionCount = 1
            c.FirstDayOfWeek = CType((MonthCalendar.FirstDayOfWeek + 6) Mod 7, Day)
            c.BoldedDates = MonthCalendar.MarkedDates
            c.AnnuallyBoldedDates = MonthCalendar.AnnuallyMarkedDates
            c.MonthlyBoldedDates = MonthCalendar.MonthlyMarkedDates
            c.ShowToday = MonthCalendar.TodayButtonVisible
            If Not MonthCalendar.CalendarDimensions.IsEmpty Then c.CalendarDimensions = MonthCalendar.CalendarDimensions
            c.MinDate = MinDate
            c.MaxDate = MaxDate
            Dim Start As Date = If(IsEmpty, Date.Today, mValue)
            c.SetDate(Start)
            AddHandler c.DateSelected, Sub(s, a)
                                           Value = a.Start.Date.Add(If(IsEmpty, TimeSpan.Zero, mValue.TimeOfDay))
                                           If mPopup IsNot Nothing Then mPopup.Close()
                                       End Sub
            mPopup = ShowDropDown(c)
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>A text box with buttons; the drop-down button shows DropDownControl under it.</summary>
    Public Class TextBoxDropDown
        Inherits DevComponents.Editors.InputControlBase

        Private mPopup As ToolStripDropDown

        Public Property DropDownControl As System.Windows.Forms.Control
        Public Property AutoFocusDropDownControl As Boolean

        Public ReadOnly Property TextBox As TextBox
            Get
                Return Box
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Box.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Box.ReadOnly = value
            End Set
        End Property

        Public Property TextAlign As HorizontalAlignment
            Get
                Return Box.TextAlign
            End Get
            Set(ByVal value As HorizontalAlignment)
                Box.TextAlign = value
            End Set
        End Property

        Public Property CharacterCasing As CharacterCasing
            Get
                Return Box.CharacterCasing
            End Get
            Set(ByVal value As CharacterCasing)
                Box.CharacterCasing = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return Box.MaxLength
            End Get
            Set(ByVal value As Integer)
                Box.MaxLength = value
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return Box.PasswordChar
            End Get
            Set(ByVal value As Char)
                Box.PasswordChar = value
            End Set
        End Property

        Public Property AutoCompleteMode As AutoCompleteMode
            Get
                Return Box.AutoCompleteMode
            End Get
            Set(ByVal value As AutoCompleteMode)
                Box.AutoCompleteMode = value
            End Set
        End Property

        Public Property AutoCompleteSource As AutoCompleteSource
            Get
                Return Box.AutoCompleteSource
            End Get
            Set(ByVal value As AutoCompleteSource)
                Box.AutoCompleteSource = value
            End Set
        End Property

        Public Property AutoCompleteCustomSource As AutoCompleteStringCollection
            Get
                Return Box.AutoCompleteCustomSource
            End Get
            Set(ByVal value As AutoCompleteStringCollection)
                Box.AutoCompleteCustomSource = value
            End Set
        End Property

        Protected Overrides Sub OnDropDown()
            If DropDownControl Is Nothing Then Return
            mPopup = ShowDropDown(DropDownControl)
            If AutoFocusDropDownControl Then DropDownControl.Focus()
        End Sub
    End Class

End Namespace
