' Turns a text box into a keyboard-driven date or time entry. KeyPress checks each keystroke,
' inserts or normalizes separators, range-checks each day/month/year or hour/minute/second part,
' and on Enter completes partial input from the current date or time before writing it to the box
' and the base Text. Entering the box reformats the stored Value. Leaving it reruns the Enter path
' on non-blank text and, when ShowCheckBox is on and the text changed since focus, recomputes
' IsChecked from whether the text parses. Enter is tracked across PreviewKeyDown, KeyPress and
' TextChanged: PreviewKeyDown saves the text and sets IsCRPressed, TextChanged writes the saved
' text back while the flag is set, and KeyPress clears it before the completion runs. Callers can
' rewrite or cancel input through BeforeDateInput and see results through AfterDateInput, KeyPress
' and AfterEnterPress.
Option Strict Off

Imports System.ComponentModel
Imports DevComponents.Editors.DateTimeAdv
Imports DevComponents.Editors
Imports System.Drawing
Imports System.Windows.Forms

Namespace cc.NorlaRix.Control
<DefaultEvent("AfterValueChange")> Public Class FastDateField
    ''' <summary>Specifies date separator to be used in date parts validation</summary>
    Public Shared DateSeparator As Char = cc.NorlaRix.Time.Day.Separator

    ''' <summary>Specifies time separator to be used in time parts validation</summary>
    Public Shared TimeSeparator As Char = cc.NorlaRix.Time.Hour.Separator

    ''' <summary>
    ''' Captured once from TimeSeparator when the type initializes; if TimeSeparator is reassigned
    ''' later, the handlers Replace the new character with this one so time text carries a single
    ''' separator.
    ''' </summary>
    Private Shared mTimeSeparator As Char = TimeSeparator
    Private mIsTime, mIsSwitchable As Boolean
	''' <summary>
	''' These bound the Enter range check and the clamped NowDate alongside MinDate/MaxDate; a value
	''' left at Date.MinValue counts as unset in FormatValue, and for MaxAllowedDate in the Enter
	''' check.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	 Property MinAllowedDate() As DateTime
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Property MaxAllowedDate() As DateTime

    Private mIsReadOnly, mIsAutoSelect, mIsShowDropdown As Boolean

    Public Sub New()
		MyBase.New()
        mIsSwitchable = False : mIsAutoSelect = False : mIsShowDropdown = True
        ' These defaults match the fallbacks in MinYear and MaxYear, so while typing a four-digit
        ' year outside 1900 to 2200 is refused.
        MinDate = New Date(1900, 1, 1) : MaxDate = New Date(2200, 12, 31)
    End Sub

    Public Shadows Property Value() As DateTime
        Get
            Value = MyBase.Value

        End Get
        Set(ByVal Value As DateTime)
            ' Clearing mTextBox1Text drops any text saved at an Enter key-down, which TextChanged
            ' would otherwise write back while IsCRPressed is set.
            mTextBox1Text = Nothing : MyBase.Value = Value
        End Set
    End Property
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' Date.MinValue is the empty marker; FormatValue leaves the text untouched for it.
            Return Me.Value.Equals(Date.MinValue)
        End Get
    End Property

    Public ReadOnly Property Focused() As Boolean
        Get
            Return TextBox1.Focused
        End Get
    End Property

    ''' <summary>
    ''' Keeps the date part of the argument and takes the time of day from Value; for example, a
    ''' midnight date with Value at 14:30 gives that date at 14:30.
    ''' </summary>
    Public Function GetTime(ByVal [Date] As Date) As Date
        ' Can not use Add as it may cause an exception
        Return [Date].AddTicks(Value.TimeOfDay.Ticks)
	End Function

	<Browsable(True), Category("Advanced")> _
	Property IsChecked() As Boolean
		Get
            ' Reading the property calls Focus on TextBox and, when that reports success, first
            ' runs the lost-focus routine, so the returned LockUpdateChecked reflects the current
            ' text.
            If TextBox.Focus() = True Then TextBox_LostFocus(Me, New System.EventArgs)
            Return LockUpdateChecked
        End Get
		Set(ByVal Value As Boolean)
            ' OnSet is raised only around the assignment, marking it as coming from this setter.
            OnSet = True : LockUpdateChecked = Value : OnSet = False
        End Set
	End Property
    <Browsable(True), Category("Advanced")> _
   Property IsTime() As Boolean
        Get
            IsTime = mIsTime
        End Get
        Set(ByVal Value As Boolean)
            mIsTime = Value
            ' A Custom format is left alone; otherwise the flag picks ShortTime or Short, which
            ' decides whether KeyPress applies the time rules or the date rules.
            If Format <> DevComponents.Editors.eDateTimePickerFormat.Custom Then
                If Value Then
                    Format = DevComponents.Editors.eDateTimePickerFormat.ShortTime
                Else : Format = DevComponents.Editors.eDateTimePickerFormat.Short
                End If
            End If
        End Set
   End Property
	<Browsable(True), Category("Advanced")> _
   Property IsSwitchable() As Boolean
        Get
            Return mIsSwitchable
        End Get
        Set(ByVal value As Boolean)
            mIsSwitchable = value
            ' The free-text button shows only when the field is switchable and not read-only;
            ' IsReadOnly applies the same rule from its side.
            ButtonFreeText.Visible = value AndAlso Not IsReadOnly

        End Set
    End Property
    ''' <summary>The property IsInFreeEntryMode is a wrapper for FreeTextEntryMode</summary>
    <Browsable(True), Category("Advanced")> _
    Property IsInFreeEntryMode() As Boolean
        Get
            Return FreeTextEntryMode
        End Get
        Set(ByVal value As Boolean)
            FreeTextEntryMode = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    ReadOnly Property MinYear() As Integer
        Get
            ' Ticks = 0 is an unassigned DateTime, so the same 1900 the constructor sets is used.
            If MinDate.Ticks = 0 Then
                Return 1900
            Else : Return MinDate.Year
            End If

        End Get
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    ReadOnly Property MaxYear() As Integer
        Get
            ' Ticks = 0 is an unassigned DateTime, so the same 2200 the constructor sets is used.
            If MaxDate.Ticks = 0 Then
                Return 2200
            Else : Return MaxDate.Year
            End If

        End Get
    End Property
    <Browsable(True), Category("Advanced")> _
     Property IsReadOnly() As Boolean
        Get
            Return mIsReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mIsReadOnly = Value
            TextBox1.ReadOnly = Value
            ' A read-only TextBox normally takes the Control back color; forcing Window keeps it
            ' looking like an ordinary field.
            If Value Then TextBox1.BackColor = SystemColors.Window
            ' Turning read-only off shows the drop-down button regardless of IsShowDropdown.
            ButtonDropDown.Visible = Not Value
            ButtonFreeText.Visible = Not Value AndAlso IsSwitchable

        End Set
    End Property
    <Browsable(True), Category("Advanced")> _
    Property IsAutoSelect() As Boolean
        Get
            Return mIsAutoSelect
        End Get
        Set(ByVal Value As Boolean)
            mIsAutoSelect = Value
        End Set
    End Property
    <Browsable(True), Category("Advanced")> _
   Property IsShowDropdown() As Boolean
        Get
            Return mIsShowDropdown
        End Get
        Set(ByVal Value As Boolean)
            mIsShowDropdown = Value
            ButtonDropDown.Visible = Value
        End Set
    End Property
    ''' <summary>
    ''' ValueBeforeFocus is compared on leave to decide whether IsChecked must be recomputed;
    ''' OnFocus suppresses the painted error mark and gates auto-select on mouse-up.
    ''' </summary>
    Private ValueBeforeFocus As String, OnFocus As Boolean
	Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        OnFocus = True : ValueBeforeFocus = TextBox1.Text : MyBase.OnGotFocus(e)
        ' Auto-select applies only while the field is editable.
        If IsAutoSelect AndAlso Not IsReadOnly Then SelectAll()
	End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        OnFocus = False : MyBase.OnLostFocus(e)
	End Sub
	Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        ' Reformatting on entry shows Value in its canonical form, or completes leftover partial
        ' text, before editing starts.
        OnFocus = True : ValueBeforeFocus = TextBox1.Text : FormatText() : MyBase.OnGotFocus(e)
	End Sub
    Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        OnFocus = False : MyBase.OnLostFocus(e)
        ' While OnGridEdit is set, the check-state update is skipped entirely.
        If OnGridEdit Then Exit Sub
        If ShowCheckBox Then
            ' Only an edit made during this focus can change the check state.
            If TextBox1.Text <> ValueBeforeFocus Then
                Dim DateStr As String = TextBox1.Text
                If Format = DevComponents.Editors.eDateTimePickerFormat.ShortTime _
                 OrElse Format = DevComponents.Editors.eDateTimePickerFormat.LongTime Then
                    ' Time text is brought to the single separator mTimeSeparator before parsing.
                    DateStr = DateStr.Replace(TimeSeparator, mTimeSeparator)
                End If
                Dim DateVal As Date
                ' Unparsable text leaves DateVal at its default, with Ticks 0.
                If IsDate(DateStr) Then
                    If Format = DevComponents.Editors.eDateTimePickerFormat.ShortTime OrElse _
                        Format = DevComponents.Editors.eDateTimePickerFormat.LongTime Then
                        DateVal = TimeValue(DateStr)
                    Else : DateVal = DateValue(DateStr)
                    End If
                End If
                ' Unparsed text and midnight typed in a time format (TimeValue gives Ticks 0) both
                ' land here. Only empty text clears the check, so bad or midnight text leaves it
                ' unchanged, while any other parsed value sets it.
                If DateVal.ToOADate = 0 Or DateVal.Ticks = 0 Then
                    If TextBox1.Text = String.Empty Then IsChecked = False
                Else : IsChecked = True
                End If
            End If
        End If
	End Sub
    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        RaiseEvent Click(Me, e)
    End Sub
    Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Sub FastDateField_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' This runs on mouse-up so it follows the caret placement done by the click.
        ' IsFocusClickDone limits it to one such click until that flag is reset.
        If OnFocus AndAlso IsAutoSelect AndAlso Not IsFocusClickDone AndAlso Not IsOnGrid AndAlso Not IsReadOnly Then IsFocusClickDone = True : SelectAll()
    End Sub
    ''' <summary>
    ''' Set from outside while a grid hosts the edit; it makes the lost-focus handler skip
    ''' check-state updates, and IsOnGrid likewise blocks the mouse-up auto-select.
    ''' </summary>
    Public OnGridEdit As Boolean
    Protected IsOnGrid As Boolean
    Dim IsFocusClickDone As Boolean, LastChar As String
   Private Sub Me_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        ' A read-only field gets the read-only highlight on focus, and the highlight is cleared
        ' again on leave.
        OnFocus = True : If IsReadOnly Then Global.My.DCControlMaster.SetReadOnlyHighlight(Me)
    End Sub
    Private Sub Me_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        OnFocus = False : If IsReadOnly Then Global.My.DCControlMaster.Highlighter.SetHighlightColor(Me, DevComponents.DotNetBar.Validator.eHighlightColor.None)
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Caret and selection are read before the key is applied, because KeyPress fires before
        ' the TextBox inserts the character.
        Dim Index As Integer = TextBox1.SelectionStart, DateStr As String = TextBox1.Text

        If e.KeyChar <> ControlChars.Cr Then 'No Enter press yet
            ' Builds the text as it would look after the key, replacing the selection; for
            ' example, text 12 with the caret at the end and key 3 gives 123. Only the tail after
            ' the insertion point is trimmed.
            DateStr = DateStr.Substring(0, Index) & CStr(e.KeyChar) _
             & DateStr.Substring(Index + TextBox1.SelectionLength).Trim()
        Else : DateStr = DateStr
        End If
        DateStr = DateStr.Replace(ControlChars.Cr, "")
        ' Handlers see the prospective text and whether Enter was pressed.
        Dim args As New DateInputBeforeEventArgs(DateStr, e.KeyChar = ControlChars.Cr)
        RaiseEvent BeforeDateInput(Me, args)
        ' A handler that sets Handled supplies replacement text, which also becomes DateStr for
        ' the rules below.
        If args.Handled Then
            IsCRPressed = False
            DateStr = args.Text : TextBox1.Text = DateStr
        End If
        ' Cancel restores the base Text unless the handler supplied its own, and leaves before any
        ' filtering or After events; e.Handled is not changed here.
        If args.Cancel Then
            IsCRPressed = False
            If Not args.Handled Then TextBox1.Text = Me.Text
            Exit Sub
        End If
        ' Shift+Enter replaces the input with the current time, or with NowDate's short date
        ' clamped to the allowed range. The Enter completion below then works on that string.
        If args.IsShiftEnter Then
            If Format = DevComponents.Editors.eDateTimePickerFormat.ShortTime _
             OrElse Format = DevComponents.Editors.eDateTimePickerFormat.LongTime Then
                DateStr = Now.ToShortTimeString.Replace(TimeSeparator, mTimeSeparator)
            Else : DateStr = NowDate().ToShortDateString
            End If
            TextBox1.Text = DateStr
            TextBox1.SelectionStart = TextBox1.Text.Length
        End If
        ' Cleared here so that text written by the completion below is not reverted by
        ' TextChanged.
        IsCRPressed = False

        ' After a digit, the prospective text is split and a separator inserted where the digit
        ' can no longer belong to the current part. If that changes the text, it is written
        ' directly and the key swallowed so it is not inserted twice.
        If DateStr.Length > 1 Then
            Dim PrevStr As String = DateStr
            Select Case e.KeyChar
                Case "0" To "9"
                    ' Time rules apply when IsTime is set or the text already holds a time
                    ' separator past its first character; otherwise date rules apply.
                    If Not (IsTime = False AndAlso DateStr.IndexOf(TimeSeparator) <= 0) OrElse DateStr.IndexOf(mTimeSeparator) > 0 Then
                        Dim Parts As String() = DateStr.Replace(TimeSeparator, mTimeSeparator).Split(mTimeSeparator)
                        Select Case Parts.Length
                            Case 1
                                ' For example, 7 then 5 gives 75, which is above 23, so it becomes
                                ' 7:5; a third digit, as in 123, always splits after two, giving
                                ' 12:3.
                                If DateStr.Length = 2 AndAlso Val(DateStr) > 23 Then
                                    DateStr = DateStr.Substring(0, 1) & mTimeSeparator & DateStr.Substring(1)
                                ElseIf DateStr.Length = 3 Then
                                    DateStr = DateStr.Substring(0, 2) & mTimeSeparator & DateStr.Substring(2)
                                End If
                            Case 2
                        End Select
                    Else
                        Dim Parts As String() = DateStr.Split(DateSeparator)
                        Select Case Parts.Length
                            Case 1
                                ' Day examples, writing the separator as /: 45 exceeds 31 and
                                ' becomes 4/5, while 123 becomes 12/3.
                                If DateStr.Length = 2 AndAlso Val(DateStr) > 31 Then
                                    DateStr = DateStr.Substring(0, 1) & DateSeparator & DateStr.Substring(1)
                                ElseIf DateStr.Length = 3 Then
                                    DateStr = DateStr.Substring(0, 2) & DateSeparator & DateStr.Substring(2)
                                End If
                            Case 2
                                ' Month: a single digit above 1 completes it, so 12/5 becomes
                                ' 12/5/; a value above 12 splits, so 12/13 becomes 12/1/3;
                                ' otherwise a second digit closes it, so 12/10 becomes 12/10/.
                                If (Parts(1).Length = 1 AndAlso Val(Parts(1)) > 1) Or Val(Parts(1)) > 12 Then DateStr = Parts(0) _
                                 & DateSeparator & Parts(1).Substring(0, 1) & DateSeparator & Parts(1).Substring(1) Else _
                                 If Parts(1).Length = 2 Then DateStr = Parts(0) & DateSeparator & Parts(1).Substring(0, 2) _
                                 & DateSeparator & Parts(1).Substring(2)
                        End Select
                    End If
                    If DateStr <> PrevStr Then
                        TextBox1.Text = DateStr : TextBox1.SelectionStart = DateStr.Length : e.Handled = True
                    End If
                Case Else
            End Select
        End If

        ' In time formats, digits must keep each part valid, separator count is limited, other
        ' punctuation becomes the time separator, and any other key is refused.
        If Format = DevComponents.Editors.eDateTimePickerFormat.ShortTime OrElse Format = DevComponents.Editors.eDateTimePickerFormat.LongTime Then
            If LastChar = "0" Then LastChar = "0"
            Select Case e.KeyChar
                Case "0" To "9"
                    If DateStr.Length > 1 Then
                        Dim Parts As String() = DateStr.Replace(TimeSeparator, mTimeSeparator).Split(mTimeSeparator)
                        ' Validation runs on DateStr, which already includes the key and any
                        ' auto-inserted separator; a fourth part is refused.
                        If Not ValidateTimeParts(0, Parts(0)) Then
                            e.Handled = True
                        ElseIf Parts.Length > 1 AndAlso Not ValidateTimeParts(1, Parts(1)) Then
                            e.Handled = True
                        ElseIf Parts.Length > 2 AndAlso Not ValidateTimeParts(2, Parts(2)) Then
                            e.Handled = True
                        ElseIf Parts.Length > 3 Then
                            e.Handled = True
                        End If
                    End If
                Case TimeSeparator
                    ' More than two separators, or a leading or doubled one (count 9), refuses the
                    ' key.
                    e.Handled = GetTimeSeparatorCount(DateStr) > 2

                Case "-", "/", "'", ".", ",", ":"
                    ' Punctuation is swapped for mTimeSeparator in the event itself, so the box
                    ' inserts that character. DateStr is rebuilt from the box because the earlier
                    ' string was built with the original key.
                    e.KeyChar = mTimeSeparator
                    DateStr = TextBox1.Text
                    DateStr = DateStr.Substring(0, Index) & CStr(e.KeyChar) _
                     & DateStr.Substring(Index + TextBox1.SelectionLength)
                    e.Handled = GetTimeSeparatorCount(DateStr) > 2

                ' Backspace passes through unfiltered.
                Case ControlChars.Back
                Case ControlChars.Cr
                    ' Enter is swallowed and the partial time completed; minutes come from the
                    ' clock only when the typed hour equals the current hour.
                    e.Handled = True
                    Dim Parts As String() = DateStr.Replace(TimeSeparator, mTimeSeparator).Split(mTimeSeparator)
                    Select Case Parts.Length
                        Case 1
                            ' For example, 9 pads to 09 and becomes 09:00, or 09 plus the current
                            ' minutes if the clock hour is 9; LongTime then appends :00.
                            If Parts(0) = "" Then DateStr = Now.ToString("HH:mm") Else DateStr = DateStr.PadLeft(2, "0")
                            DateStr = DateStr & mTimeSeparator
                            If Val(Parts(0)) = Now.Hour Then DateStr = DateStr & Now.ToString("mm") Else DateStr = DateStr & "00"
                            If Format = DevComponents.Editors.eDateTimePickerFormat.LongTime Then DateStr = DateStr _
                             & mTimeSeparator & "00"
                        Case 2
                            ' A trailing separator, as in 9:, is kept or added and padded to 09:,
                            ' then minutes are appended; otherwise both parts are padded, so 9:5
                            ' becomes 09:05.
                            If Parts(1) = "" Then
                                If Not DateStr.EndsWith(TimeSeparator) AndAlso Not DateStr.EndsWith(mTimeSeparator) _
                                 Then DateStr = DateStr & mTimeSeparator
                                DateStr = DateStr.PadLeft(3, "0")
                                If Val(Parts(0)) = Now.Hour Then DateStr = DateStr & Now.ToString("mm") Else _
                                 DateStr = DateStr & "00"
                            Else : DateStr = Parts(0).PadLeft(2, "0") & mTimeSeparator & Parts(1).PadLeft(2, "0")
                            End If
                            If Format = DevComponents.Editors.eDateTimePickerFormat.LongTime Then DateStr = DateStr _
                             & mTimeSeparator & "00"
                        Case 3
                            DateStr = Parts(0) & mTimeSeparator & Parts(1) & mTimeSeparator & Parts(2)
                    End Select
                    ' Only text that parses is written to the box and the base Text; anything else
                    ' is left as typed.
                    If IsDate(DateStr) Then TextBox1.Text = DateStr : MyBase.Text = DateStr : TextBox1.SelectionStart = DateStr.Length
                Case Else
                    ' Letters and other keys are refused.
                    e.Handled = True
            End Select
            LastChar = e.KeyChar
        ElseIf Not (Format = DevComponents.Editors.eDateTimePickerFormat.Custom AndAlso CustomFormat > "" _
         AndAlso CustomFormat.IndexOf("HH", System.StringComparison.CurrentCultureIgnoreCase) >= 0) Then
            ' Every format except the two time ones ends here, unless it is Custom with "HH"
            ' anywhere in it, which gets no key filtering.
            Select Case e.KeyChar
                Case "0" To "9"
                    If DateStr.Length > 1 Then
                        Dim Parts As String() = DateStr.Split(DateSeparator)
                        If Not ValidateDateParts(0, Parts(0)) Then
                            e.Handled = True
                        ElseIf Parts.Length > 1 AndAlso Not ValidateDateParts(1, Parts(1)) Then
                            e.Handled = True
                        ElseIf Parts.Length > 2 AndAlso Not ValidateDateParts(2, Parts(2)) Then
                            e.Handled = True
                        ElseIf Parts.Length > 3 Then
                            e.Handled = True
                        End If
                    End If
                Case DateSeparator
                    ' The same separator rule as for time applies: more than two, or a leading or
                    ' doubled one, refuses the key.
                    e.Handled = GetDateSeparatorCount(DateStr) > 2
                Case "-", "/", "'", ".", ","

                    ' Punctuation is swapped for DateSeparator, and the prospective text is
                    ' rebuilt with it as for time.
                    e.KeyChar = DateSeparator
                    DateStr = TextBox1.Text
                    DateStr = DateStr.Substring(0, Index) & CStr(e.KeyChar) _
                     & DateStr.Substring(Index + TextBox1.SelectionLength)
                    e.Handled = GetDateSeparatorCount(DateStr) > 2
                Case ControlChars.Back
                Case ControlChars.Cr
                    ' Enter completes missing parts from NowDate, which is the clock clamped to
                    ' the allowed range.
                    e.Handled = True
                    Dim Parts As String() = DateStr.Split(DateSeparator)
                    Select Case Parts.Length

                        Case 1
                            ' Examples with / as separator: empty input becomes today's
                            ' day/month/year, and 5 becomes 5/month/year.
                            If Parts(0) = "" Then DateStr = CStr(NowDate.Day)
                            DateStr = DateStr & DateSeparator & NowDate.Month & DateSeparator & NowDate.Year
                        Case 2
                            ' 5/ gets the current month and the year, while 5/3 gets only the
                            ' year.
                            If Parts(1) = "" Then DateStr = DateStr & NowDate.Month
                            DateStr = DateStr & DateSeparator & NowDate.Year

                        Case 3
                            If Parts(2).Length = 0 Then
                                Parts(2) = CStr(NowDate.Year)
                            Else
                                ' A four-digit year commits at once: the text is written,
                                ' KeyPress, AfterEnterPress and AfterDateInput are raised, and the
                                ' method returns before the range check below.
                                If Parts(2).Length = 4 Then
                                    If IsDate(DateStr) Then
                                        MyBase.Text = DateStr
                                    End If
                                    TextBox1.Text = DateStr
                                    RaiseEvent KeyPress(sender, e)
                                    If e.KeyChar = ControlChars.Cr Then
                                        If args.IsShiftEnter Then TextBox1.SelectionStart = TextBox1.Text.Length
                                        RaiseEvent AfterEnterPress(Me, New System.EventArgs)
                                    End If
                                    args.Text = TextBox1.Text
                                    RaiseEvent AfterDateInput(Me, args)
                                    Exit Sub

                                Else
                                    ' Short years are windowed on NowDate's last two digits plus
                                    ' 10: when those digits are 24, 30 stays in the current
                                    ' century while 40 takes the century before. A one-digit year
                                    ' takes the first three digits of the chosen year.
                                    If Val(Parts(2)) > Val(NowDate.Year.ToString.Substring(2, 2)) + 10 Then _
                                     Parts(2) = CStr(NowDate.Year - 100).Substring(0, 4 - Parts(2).Length) & Parts(2) _
                                     Else : Parts(2) = NowDate.Year.ToString.Substring(0, 4 - Parts(2).Length) & Parts(2)
                                End If
                            End If
                            ' The month is padded to two digits; the day is kept as typed.
                            If Parts(1).Length = 1 Then Parts(1) = "0" & Parts(1)
                            DateStr = Parts(0) & DateSeparator & Parts(1) & DateSeparator & Parts(2)
                            ' Text that does not parse stays in the box without reaching the base
                            ' Text.
                            If IsDate(DateStr) Then 'ignore NAN values
                                MyBase.Text = DateStr : TextBox1.Text = DateStr
                            Else : TextBox1.Text = DateStr
                            End If

                    End Select
                    If IsDate(DateStr) Then 'ignore NAN values
                        ' Parts still holds the split taken before completion, so input completed
                        ' from one or two parts skips the range test below and is committed
                        ' directly.
                        Dim DateVal As Date = DateValue(DateStr)
                        ' Both MinDate/MaxDate and MinAllowedDate/MaxAllowedDate apply, compared
                        ' by date only. A MaxAllowedDate left at Date.MinValue counts as unset, as
                        ' in FormatValue. Out-of-range text stays in the box and Enter is swallowed.
                        If Parts.Length = 3 AndAlso Not (DateVal >= MinDate.Date AndAlso DateVal <= MaxDate.Date _
                         AndAlso DateVal >= MinAllowedDate.Date AndAlso (MaxAllowedDate.Equals(Date.MinValue) OrElse DateVal <= MaxAllowedDate.Date)) Then
                            ' Do not allow enter press when dates are out of bounds else NULL value gets assigned to Field.Value
                            e.Handled = True
                            If args.IsEnterPressed Then TextBox1.SelectionStart = TextBox1.Text.Length
                        Else
                            ' In-range or incomplete input is committed to both the box and the
                            ' base Text, with the caret at the end.
                            TextBox1.Text = DateStr : MyBase.Text = DateStr : TextBox1.SelectionStart = TextBox1.Text.Length
                        End If

                    End If
                Case Else
                    ' Letters and other keys are refused.
                    e.Handled = True

            End Select
        End If
        ' For an ordinary key, the box text here is still the text before the TextBox applies the
        ' key, unless a rule above wrote it.
        args.Text = TextBox1.Text : RaiseEvent AfterDateInput(Me, args)
        ' Subscribers see e.Handled as the rules above left it.
        RaiseEvent KeyPress(sender, e)
        ' Reaching here on Enter raises AfterEnterPress and marks the key handled so the TextBox
        ' does not act on it.
        If e.KeyChar = ControlChars.Cr Then RaiseEvent AfterEnterPress(Me, New System.EventArgs) : e.Handled = True
    End Sub
    Event BeforeDateInput(ByVal sender As Object, ByVal e As DateInputBeforeEventArgs)
    Event AfterDateInput(ByVal sender As Object, ByVal e As DateInputEventArgs)
    Event AfterEnterPress(ByVal sender As Object, ByVal e As System.EventArgs)
    Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Private Sub TextField_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        RaiseEvent KeyUp(Me, e)
    End Sub
    Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Private Function NowDate() As Date
        NowDate = Now()
        ' Now is clamped above MaxAllowedDate only when that year is past 1899, so an unset
        ' maximum is ignored. The minimum is checked only when the maximum did not apply, and a
        ' Date.MinValue minimum never clamps.
        If NowDate > MaxAllowedDate AndAlso MaxAllowedDate.Year > 1899 Then NowDate = MaxAllowedDate _
        Else : If NowDate < MinAllowedDate Then NowDate = MinAllowedDate
    End Function

    Private Function ValidateDateParts(ByVal Index As Integer, ByVal Part As String) As Boolean
        ' Val reads leading digits, so an empty part gives 0.
        Dim Val As Integer = Microsoft.VisualBasic.Val(Part)
        Select Case Index
            Case 0
                ' One character is always accepted while typing, and 00 is refused for day and
                ' month; for example, 32 is refused while 3 then 1 is accepted.
                If Part.Length <= 1 Then Return True
                If Part = "00" OrElse Part.Length > 2 Then
                    Return False
                ElseIf Val > 31 Then
                    Return False
                End If
            Case 1
                If Part.Length <= 1 Then Return True
                If Part = "00" OrElse Part.Length > 2 Then
                    Return False
                ElseIf Val > 12 Then
                    Return False
                End If
            Case 2
                ''Part 3 can be length 4 and between MinYear, MaxYear: before anything
                If Part.Length <= 3 Then Return True
                If Part.Length > 4 Then Return False
                If Val < MinYear OrElse Val > MaxYear Then Return False
            ' A fourth date part is refused.
            Case Else
                Return False

        End Select
        Return True
    End Function
    Private Function ValidateTimeParts(ByVal Index As Integer, ByVal Part As String) As Boolean
        ' Allow at most two digits in each part.
        Dim Val As Integer = Microsoft.VisualBasic.Val(Part)
        Select Case Index
            Case 0
                ' Unlike date parts, time parts allow 00; the hour is at most 23, and minutes and
                ' seconds at most 59, so 24 or 60 is refused.
                If Part.Length <= 1 Then Return True
                If Part.Length > 2 Then
                    Return False
                ElseIf Val > 23 Then
                    Return False
                End If
            Case 1, 2
                If Part.Length <= 1 Then Return True
                If Part.Length > 2 Then
                    Return False
                ElseIf Val > 59 Then
                    Return False
                End If
            Case Else
                Return False

        End Select
        Return True
    End Function

    Private Function GetDateSeparatorCount(ByVal Text As String) As Integer
        ' Count holds the previous separator's index and starts at -1, so a separator at index 0
        ' also counts as adjacent. A leading or doubled separator returns 9, above any allowed
        ' count; otherwise the separators are counted, so 12/5/ gives 2 and /5 gives 9.
        Dim Count As Integer = -1
        Dim Index As Integer = Text.IndexOf(DateSeparator)

        Do While Index >= 0
            If Index = Count + 1 Then
                Return 9
            End If
            Count = Index
            GetDateSeparatorCount += 1
            Index = Text.IndexOf(DateSeparator, Index + 1)
        Loop
    End Function

    Private Function GetTimeSeparatorCount(ByVal Text As String) As Integer
        ' Works like GetDateSeparatorCount after normalizing to mTimeSeparator; for example,
        ' 12:30: gives 2, while 12:: gives 9.
        Text = Text.Replace(TimeSeparator, mTimeSeparator)
        Dim Count As Integer = -1
        Dim Index As Integer = Text.IndexOf(mTimeSeparator)

        Do While Index >= 0
            If Index = Count + 1 Then
                Return 9
            End If
            Count = Index
            GetTimeSeparatorCount += 1
            Index = Text.IndexOf(mTimeSeparator, Index + 1)
        Loop
    End Function
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
    End Sub
    Private Sub FormatText()
        ' format the value we do have in the field
        If IsDate(TextBox1.Text) Then
            FormatValue()
        ElseIf TextBox1.Text <> "" Then
            ' Unparsable non-empty text is run through the Enter completion, then formatted if
            ' that made it parse. Gold is set afterwards in either case and stays until
            ' TextChanged next resets it.
            TextBox1_KeyPress(TextBox1, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
            If IsDate(TextBox1.Text) Then FormatValue()
            TextBox1.BackColor = Color.Gold 'value is out of bounds range
        End If
	End Sub
    Private Sub FormatValue()
        ' onFormat is raised only around the text writes below.
        onFormat = True
        ' Format the text into the appropriate format
        Dim DateVal As Date = Me.Value
        ' A Date.MinValue Value counts as empty, so the text is left untouched.
        If Not DateVal.Equals(Date.MinValue) Then
            If Format = DevComponents.Editors.eDateTimePickerFormat.ShortTime Then
                TextBox1.Text = DateVal.ToString("HH:mm")
            ElseIf Format = DevComponents.Editors.eDateTimePickerFormat.LongTime Then
                TextBox1.Text = DateVal.ToString("HH:mm:ss")
            Else
                ' Gold marks a Value outside the allowed dates or years; the text is still shown.
                If Not MinAllowedDate.Equals(Date.MinValue) AndAlso MinAllowedDate > DateVal Then
                    TextBox1.BackColor = Color.Gold
                ElseIf Not MaxAllowedDate.Equals(Date.MinValue) AndAlso MaxAllowedDate < DateVal Then
                    TextBox1.BackColor = Color.Gold
                ElseIf MinYear > 0 AndAlso MinYear > DateVal.Year Then
                    TextBox1.BackColor = Color.Gold
                ElseIf MaxYear > 0 AndAlso MaxYear < DateVal.Year Then
                    TextBox1.BackColor = Color.Gold
                End If

                TextBox1.Text = DateVal.ToShortDateString()
            End If
            ' The base Text is kept in step with what the box displays.
            MyBase.Text = TextBox1.Text
        End If
        onFormat = False
    End Sub

    Dim LastText As String, OldVal As String, mTextBox1Text As String
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' While an Enter is pending, the change is undone by writing back the text saved at
        ' key-down.
        If Not IsCRPressed Then
            ' OldVal keeps the last text that was empty or parsed; every change resets the Gold
            ' marking and runs DoValueChanged.
            If TextBox1.Text = "" OrElse IsDate(TextBox1.Text) Then OldVal = TextBox1.Text
            TextBox1.BackColor = SystemColors.Window
            DoValueChanged()

        Else : TextBox1.Text = mTextBox1Text
        End If
    End Sub

    Private Sub TextBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBox1.PreviewKeyDown
        ' PreviewKeyDown runs before KeyPress, so the text is saved before the Enter handling can
        ' change it.
        If e.KeyCode = Keys.Enter Then mTextBox1Text = TextBox1.Text : IsCRPressed = True
    End Sub

   Private Sub FastDateField_ButtonFreeTextClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.ButtonFreeTextClick
        ' Assigning a WithEvents variable moves the Handles-bound handlers to the new box, so
        ' every rule here then applies to the box GetFreeTextBox returns.
        If Not ButtonFreeText.Checked Then TextBox1 = GetFreeTextBox()
    End Sub

    Private Sub FastDateField_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ' Leaving with non-blank text runs the same Enter completion, committing partial input.
        If TextBox1.Text.Trim() > "" Then TextBox1_KeyPress(sender, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub FastDateField_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

    End Sub

    Private Sub FastDateField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

    End Sub

    Public valIsPaintErr As Boolean
    Friend valHasErr As Boolean
    Private Sub DateField_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' A small OrangeRed e is drawn at the lower left while an error is flagged and error
        ' painting is on, but not while the field has focus.
        If valIsPaintErr AndAlso Not OnFocus AndAlso valHasErr Then
            Dim TextLocation As New Point
            TextLocation.X = 0
            TextLocation.Y = Height - 12
            e.Graphics.DrawString("e", New System.Drawing.Font(Font.Name, 7), New SolidBrush(Color.OrangeRed), CType(TextLocation, PointF))
        End If

    End Sub
    Public Sub SelectAll()
        TextBox1.SelectionStart = 0 : TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub FastDateField_ButtonClearClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.ButtonClearClick
        ' Focus returns to the text box after the clear button is clicked.
        TextBox1.Focus()

    End Sub


End Class
End Namespace
