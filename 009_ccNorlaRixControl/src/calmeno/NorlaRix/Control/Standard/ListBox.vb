' Extends the WinForms list box into a list editor with an optional "new entry" row pinned at
' index 0, a companion text box for typing, and assignable up, down, new, delete and end-edit
' buttons. Add wraps items as ListBoxItem, and OnDrawItem paints them, recording the edit strip
' that tells clicks on it from ordinary clicks. Each selection change passes through
' OnSelectedIndexChanged, where it can be redirected, vetoed through SelectedIndexChanging, or
' passed on to the base event. That event's handler recomputes the button flags, pushes them to
' the buttons and loads the selected text into the editor. EndEdit writes the editor text back as
' a new item or a rename, and focus changes feed before and after snapshots to an undo master.
Imports cc.NorlaRix.Control
Imports System.ComponentModel

Namespace Global.cc.NorlaRix.Control.Standard
''' <summary>
''' Several Boolean flags (OnTextSwitch, OnEventCancel, IsOnMove, mOnFill) are raised around calls
''' that re-enter the selection or text-change handlers and lowered afterwards, so those handlers
''' can tell a programmatic change from a user one.
''' </summary>
Public Class ListBox
    Inherits System.Windows.Forms.ListBox
    Implements IEnabledEditorButtons
    Implements UnDo.IUndoableObject


#Region "Attributes"
    Private mNewEntryText As String
    ''' <summary>
    ''' Bounds of row 0 as last painted; set only while a new-entry row exists.
    ''' </summary>
    Private FirstItemBounds As Rectangle
    ''' <summary>
    ''' Right-hand edit strip of the last painted row; every row shares its X, so OnMouseDown uses
    ''' it to hit-test clicks.
    ''' </summary>
    Private EditRect As Rectangle
    ''' <summary>
    ''' True when the last mouse down fell in the edit strip; decides whether EditItemSelected is
    ''' raised and whether the jump away from the new-entry row is skipped.
    ''' </summary>
    Private WasIdEdit As Boolean
    ''' <summary>
    ''' Set only while OnSelectedIndexChanged restores the previous index after a veto, so the
    ''' nested change it causes does nothing but record mIndex.
    ''' </summary>
    Private OnEventCancel As Boolean
    ''' <summary>
    ''' Last index recorded by OnSelectedIndexChanged; the target restored when
    ''' SelectedIndexChanging is cancelled.
    ''' </summary>
    Private mIndex As Integer

#End Region


#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Fill"
    ''' <summary>
    ''' Switches to owner drawing so OnDrawItem paints the rows, then fills with no preferred
    ''' selection; the two-argument string overload does not set the draw mode itself.
    ''' </summary>
    Public Overloads Sub Fill(ByVal Lines() As String)
        MyBase.DrawMode = DrawMode.OwnerDrawFixed
        Fill(Lines, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the list: Clear restores the new-entry row when configured, Add wraps each line,
    ''' and the matching line is selected. If nothing matches (including an empty or Nothing
    ''' SelectedText) and a new-entry row exists, that row is selected instead. Button states are
    ''' pushed last.
    ''' </summary>
    Public Overloads Sub Fill(ByVal Lines() As String, ByVal SelectedText As String)
        Me.Clear()
        For Each Line As String In Lines
            Me.Add(Line)
        Next
        If Not Me.SelectItem(SelectedText) Then
            If Me.HasNewEntryItem Then
                Me.SelectedIndex = 0
            End If
        End If
        EnableButtons()
    End Sub

    Public Overloads Sub Fill(ByVal List As System.Collections.IList)
        Fill(List, Nothing)
    End Sub

    ''' <summary>
    ''' Same flow as the string overload for arbitrary objects; non-string items are wrapped with
    ''' their ToString text, and SelectedItem is matched by its ToString text too.
    ''' </summary>
    Public Overloads Sub Fill(ByVal List As System.Collections.IList, ByVal SelectedItem As Object)
        MyBase.DrawMode = DrawMode.OwnerDrawFixed
        Me.Clear()
        For Each Item As Object In List
            Me.Add(Item)
        Next
        If Not Me.SelectItem(SelectedItem) Then
            If Me.HasNewEntryItem Then
                Me.SelectedIndex = 0
            End If
        End If
        EnableButtons()
    End Sub
#End Region

#Region "NewEntryText"
    ''' <summary>
    ''' Text of the row that Clear places at index 0 when HasNewEntryItem is set; when empty or
    ''' Nothing, no such row is added.
    ''' </summary>
    <Category("Advanced")> _
    Public Property NewEntryText() As String
        Get
            Return mNewEntryText
        End Get
        Set(ByVal Value As String)
            mNewEntryText = Value
        End Set
    End Property
#End Region

#Region "SelectItem"
    ''' <summary>
    ''' Selects the first item whose display text matches under current-culture, case-insensitive
    ''' rules, e.g. "apple" selects "Apple". An empty or Nothing Text, or no match, leaves the
    ''' selection unchanged and returns the default False.
    ''' </summary>
    Public Function SelectItem(ByVal Text As String) As Boolean
        If Text <> "" Then
            For i As Integer = 0 To Me.Items.Count - 1
                If Me.Items(i).ToString.Equals(Text, System.StringComparison.CurrentCultureIgnoreCase) Then
                    Me.SelectedIndex = i
                    Return True
                End If
            Next
        End If
    End Function


    ''' <summary>
    ''' Matches by the object's ToString text; Nothing is treated as an empty text and so returns
    ''' False.
    ''' </summary>
    Public Function SelectItem(ByVal Item As Object) As Boolean
        If Item IsNot Nothing Then
            Return SelectItem(Item.ToString)
        Else
            Return SelectItem(String.Empty)
        End If
    End Function

    ''' <summary>
    ''' Checks uniqueness while ignoring the currently selected row, so renaming the selected item
    ''' to its own text still counts as unique.
    ''' </summary>
    Default Public Overloads ReadOnly Property IsUnique(ByVal Text As String) As Boolean
        Get
            Return IsUnique(Text, MyBase.SelectedIndex)
        End Get
    End Property

    ''' <summary>
    ''' Trims Text, then returns False only when a row other than Index has the same display text,
    ''' ignoring case under invariant rules. The scan runs only if Items.Contains first reports the
    ''' trimmed text; otherwise the result is True. Passing -1 as Index compares against every row.
    ''' </summary>
    Default Public Overloads ReadOnly Property IsUnique(ByVal Text As String, ByVal Index As Integer) As Boolean
        Get
            Text = Text.Trim
            If Me.Items.Contains(Text) Then
                For i As Integer = 0 To Me.Items.Count - 1
                    If i <> Index Then
                        If Me.Items(i).ToString.Equals(Text, StringComparison.InvariantCultureIgnoreCase) Then
                            Return False
                        End If
                    End If
                Next
            End If
            Return True
        End Get
    End Property

#End Region

#Region "CustomCalls"
    ''' <summary>
    ''' Strings become new ListBoxItem rows, ListBoxItem instances are added as they are, and any
    ''' other object is wrapped with its ToString text plus the object itself. Item must not be
    ''' Nothing, since that case reaches Item.ToString.
    ''' </summary>
    Public Overloads Sub Add(ByVal Item As Object)
        If TypeOf (Item) Is String Then
            Me.Items.Add(New ListBoxItem(Item))
        ElseIf TypeOf (Item) Is ListBoxItem Then
            Me.Items.Add(Item)
        Else
            Me.Items.Add(New ListBoxItem(Item.ToString, Item))
        End If
    End Sub
#End Region

#Region "OnDraw"
    ''' <summary>
    ''' Paints one row. Without a new-entry row it draws plain text. With one, row 0 gets a dark
    ''' band (orange when selected) and the New16 image, while other rows get bold text clipped
    ''' short of a grey edit strip on the right, with a single Edit16 image among them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        ' Index is -1 when the list is empty and only the background and focus need painting.
        If e.Index < 0 Then Exit Sub
        Dim OItem As Object = Me.Items(e.Index)
        Dim sText As String
        If TypeOf OItem Is String Then
            sText = OItem
        Else
            sText = OItem.ToString
        End If

        If Not HasNewEntryItem Then
            Using TextBrush As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(sText, e.Font, TextBrush, e.Bounds.Left, e.Bounds.Top)
            End Using
        Else
            If HasNewEntryItem Then
                ' w is the row height plus one; for a 16-pixel row w is 17, so EditRect spans the
                ' rightmost 25 pixels (w + 8) and is 17 high.
                Dim w As Integer = (e.Bounds.Bottom - e.Bounds.Top) + 1

                EditRect = New Rectangle(e.Bounds.Right - w - 8, e.Bounds.Y, w + 8, w)
                e.Graphics.FillRectangle(SystemBrushes.ControlLight, EditRect)

                Dim LineColor As Color

                ' The icon box starts 16 pixels from the right edge and is w square, so it sits
                ' inside the 25-pixel strip.
                Dim ImageRect As New Rectangle(e.Bounds.Right - 16, e.Bounds.Y, w, w)

                If e.Index = 0 Then
                    FirstItemBounds = e.Bounds

                    Dim BackColor As Color = SystemColors.ControlDark
                    Dim ForeColor As Color = SystemColors.ControlLightLight
                    If SelectedIndex = e.Index Then
                        BackColor = Color.Orange
                    End If
                    LineColor = SystemColors.ControlLight
                    Using BackBrush As New SolidBrush(BackColor), TextBrush As New SolidBrush(ForeColor)
                        e.Graphics.FillRectangle(BackBrush, e.Bounds)
                        e.Graphics.DrawString(sText, e.Font, TextBrush, e.Bounds.Left, e.Bounds.Top)
                    End Using
                    ' Shrinks the icon box by one pixel on every side so the image stays inside
                    ' the row band.
                    ImageRect = New Rectangle(ImageRect.X + 1, ImageRect.Y + 1, ImageRect.Width - 2, ImageRect.Height - 2)
                    e.Graphics.DrawImage(My.Resources.Resources.New16, ImageRect)
                Else
                    LineColor = SystemColors.ControlDark
                    Using EditFont As New Font(e.Font, FontStyle.Bold), TextBrush As New SolidBrush(e.ForeColor)
                        ' Text is clipped to the row width minus the strip so long labels do not
                        ' run under the edit strip.
                        Dim TextRect As New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - w - 8, e.Bounds.Height)
                        e.Graphics.DrawString(sText, EditFont, TextBrush, TextRect)
                    End Using
                    ' Only one Edit16 image is drawn: on row 1 when there is one real item, or on
                    ' row 2 when there are more.
                    If (e.Index = 1 And Me.Count = 2) OrElse (e.Index = 2 And Me.Count > 2) Then
                        If e.Index = 2 And Me.Count > 2 Then
                            ' Shifting up 8 pixels makes the image straddle the border between
                            ' rows 1 and 2; with 16-pixel rows it covers from 8 pixels above row 2
                            ' to 9 pixels below it.
                            ImageRect = New Rectangle(New Point(ImageRect.X, ImageRect.Y - 8), ImageRect.Size)
                        End If
                        e.Graphics.DrawImage(My.Resources.Resources.Edit16, ImageRect)
                    End If
                End If

                ' Vertical divider on the strip's left edge, light beside the new-entry band and
                ' dark beside normal rows.
                Using LinePen As New Pen(LineColor)
                    e.Graphics.DrawLine(LinePen, New Point(EditRect.Left, EditRect.Top), New Point(EditRect.Left, EditRect.Bottom))
                End Using

                If e.Index <> 0 Then
                    ' The last row closes the strip with a line along its bottom edge.
                    If e.Index = Me.Count - 1 Then
                        e.Graphics.DrawLine(SystemPens.ControlDark, New Point(EditRect.Left, EditRect.Bottom + 0), New Point(EditRect.Right, EditRect.Bottom + 0))
                    End If
                End If
            End If
        End If

        MyBase.OnDrawItem(e)
        ' Gives each painted ListBoxItem a back-reference to this list box; an item gets it once
        ' it has been drawn.
        If TypeOf OItem Is ListBoxItem Then
            CType(OItem, ListBoxItem).mListBox = Me
        End If
    End Sub

    ''' <summary>
    ''' Records whether the press was in the edit strip before the base handler changes the
    ''' selection, so OnSelectedIndexChanged sees the flag for this click. Without a new-entry row
    ''' the flag is not updated.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        If HasNewEntryItem Then
            WasIdEdit = e.Location.X >= Me.EditRect.X
        End If
        MyBase.OnMouseDown(e)
    End Sub
    ''' <summary>
    ''' Gatekeeper for selection changes, skipped while the Text setter swaps items or a veto is
    ''' being undone. If the new-entry row was already current and is chosen again outside the edit
    ''' strip, selection moves to row 1. If it is chosen while New is disabled, only the editor is
    ''' focused. Otherwise SelectedIndexChanging may veto the change, restoring mIndex; if not,
    ''' EditItemSelected fires for edit-strip clicks, then the base event.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        If Not OnTextSwitch Then
            If Not OnEventCancel Then

                If Not WasIdEdit Then
                    If IsNewEntry AndAlso HasNewEntryItem AndAlso MyBase.SelectedIndex = 0 AndAlso Items.Count > 1 Then
                        SelectedIndex = 1
                        ' Exit skips the mIndex update here; the nested change caused by setting
                        ' SelectedIndex = 1 records it instead.
                        Exit Sub
                    End If
                End If

                If HasNewEntryItem AndAlso MyBase.SelectedIndex = 0 AndAlso Not NewEnabled Then
                    If Me.EditTextBox IsNot Nothing Then
                        Me.EditTextBox.Focus()
                    End If
                Else
                    Dim eC As New CancelEventArgs
                    RaiseEvent SelectedIndexChanging(Me, eC)

                    If Not eC.Cancel Then
                        If WasIdEdit Then
                            RaiseEvent EditItemSelected(Me, e)
                        End If
                        MyBase.OnSelectedIndexChanged(e)
                    Else
                        ' The guard makes the nested change caused by restoring mIndex pass
                        ' straight to the mIndex update.
                        OnEventCancel = True
                        Me.SelectedIndex = mIndex
                        OnEventCancel = False
                    End If
                End If


            End If
        End If
        ' Runs on every path but the redirect, including the skipped ones, so mIndex tracks the
        ' actual selection.
        mIndex = Me.SelectedIndex
    End Sub


#End Region

#Region "SelectedIndexChanged"
    ''' <summary>
    ''' Raised before SelectedIndexChanged when the accepted change came from a click in the edit
    ''' strip.
    ''' </summary>
    Event EditItemSelected(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised before each change that reaches the base event; setting Cancel restores the previous
    ''' index instead.
    ''' </summary>
    Event SelectedIndexChanging(ByVal sender As Object, ByVal e As CancelEventArgs)

#End Region

#Region "Selected Changed"
    ''' <summary>
    ''' Recomputes button flags. On the new-entry row IsNewEntry is set and New, Delete, Up and Down
    ''' are cleared; on other rows they are set, then Up is cleared on the first movable row and
    ''' Down on the last. With a new-entry row plus three items, index 1 gives Up off, Down on;
    ''' index 3 gives Up on, Down off. Buttons and EditButtonsEnabledChanged update only when a flag
    ''' changed; the editor always refreshes.
    ''' </summary>
    Private Sub ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SelectedIndexChanged
        Dim si As Integer = Me.SelectedIndex
        Dim wasNewEntry As Boolean = HasNewEntryItem AndAlso si = 0
        Dim nenabled As Boolean = mIsNewEnabled
        Dim eenabled As Boolean = mIsEditEnabled
        Dim denabled As Boolean = mIsDeleteEnabled
        Dim uenabled As Boolean = mIsUpEnabled
        Dim denabled2 As Boolean = mIsDownEnabled
        mIsNewEntry = wasNewEntry
        mIsNewEnabled = Not wasNewEntry
        mIsDeleteEnabled = Not wasNewEntry
        mIsDownEnabled = Not wasNewEntry
        mIsUpEnabled = Not wasNewEntry
        If Not wasNewEntry Then
            ' Row 1 is the first movable row when row 0 is the pinned new-entry row.
            If HasNewEntryItem AndAlso si < 2 Then
                mIsUpEnabled = False
            ElseIf IsFirstSelected Then
                mIsUpEnabled = False
            End If
            If IsLastSelected Then
                mIsDownEnabled = False
            End If
        End If
        ' changed is True when any of the five flags differs from its previous value.
        Dim changed As Boolean
        If nenabled <> mIsNewEnabled Then
            changed = True
        ElseIf eenabled <> mIsEditEnabled Then
            changed = True
        ElseIf denabled <> mIsDeleteEnabled Then
            changed = True
        ElseIf uenabled <> mIsUpEnabled Then
            changed = True
        ElseIf denabled2 <> mIsDownEnabled Then
            changed = True
        End If
        If changed Then
            EnableButtons()
            RaiseEvent EditButtonsEnabledChanged(Me, Me)
        End If
        SetText()
    End Sub
#End Region

#Region "EnableButtons"
    ''' <summary>
    ''' Copies the current flags onto whichever buttons are assigned; the end-edit button is handled
    ''' by EnableEndEditButton instead.
    ''' </summary>
    Private Sub EnableButtons()
        If UpButton IsNot Nothing Then
            UpButton.Enabled = UpEnabled
        End If
        If DownButton IsNot Nothing Then
            DownButton.Enabled = DownEnabled
        End If
        If NewButton IsNot Nothing Then
            NewButton.Enabled = NewEnabled
        End If
        If DeleteButton IsNot Nothing Then
            DeleteButton.Enabled = DeleteEnabled
        End If
    End Sub
#End Region

#Region "Editor"


    ''' <summary>
    ''' Declared WithEvents so its TextChanged is handled as soon as a text box is assigned to
    ''' EditTextBox.
    ''' </summary>
    Private WithEvents mEditTextbox As TextBox
    <Category("Advanced")> _
    Public Property EditTextBox() As System.Windows.Forms.TextBox
        Get
            Return mEditTextbox
        End Get
        Set(ByVal value As System.Windows.Forms.TextBox)
            mEditTextbox = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the selection into the editor: cleared for the new-entry row, otherwise the item's tag
    ''' and text. Filling is wrapped in mOnFill so the resulting TextChanged keeps end edit disabled
    ''' until the user types. Skipped during a move so the re-selection inside MoveUp or MoveDown
    ''' does not reload or refocus the editor.
    ''' </summary>
    Private Sub SetText()
        If EditTextBox IsNot Nothing AndAlso Not IsOnMove Then
            If IsNewEntry Then
                EditTextBox.Clear()
            Else
                mOnFill = True
                EditTextBox.Tag = FirstSelectedTag
                EditTextBox.Text = Me.Text
                mOnFill = False
            End If
            EditTextBox.Focus()
        End If
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property HasSelection() As Boolean
        Get
            Return Me.SelectedIndices.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when nothing is selected or the first selected item is not a ListBoxItem, as
    ''' the function's default result.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property FirstSelectedItem() As ListBoxItem
        Get
            If HasSelection Then
                If TypeOf Me.SelectedItems(0) Is ListBoxItem Then
                    Return CType(Me.SelectedItems(0), ListBoxItem)
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rules as FirstSelectedItem, returning the item's Tag.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property FirstSelectedTag() As Object
        Get
            If HasSelection Then
                If TypeOf Me.SelectedItems(0) Is ListBoxItem Then
                    Return CType(Me.SelectedItems(0), ListBoxItem).Tag
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same rules as FirstSelectedItem, returning the item's Text typed as Object.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property FirstSelectedText() As Object
        Get
            If HasSelection Then
                If TypeOf Me.SelectedItems(0) Is ListBoxItem Then
                    Return CType(Me.SelectedItems(0), ListBoxItem).Text
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' True while SetText or EndEdit writes into the editor, telling EnableEndEditButton the change
    ''' is not the user's.
    ''' </summary>
    Private mOnFill As Boolean
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property OnFill As Boolean
        Get
            Return mOnFill
        End Get
    End Property
    Private Sub mEditTextbox_TextChanged(sender As Object, e As EventArgs) Handles mEditTextbox.TextChanged
        EnableEndEditButton()
    End Sub

    Private mIsEndEditEnabled As Boolean
    ''' <summary>
    ''' End edit is enabled when the editor holds non-blank text and is not being filled by code;
    ''' the state and EditButtonsEnabledChanged change only when that result flips.
    ''' </summary>
    Private Sub EnableEndEditButton()
        If EditTextBox Is Nothing Then Exit Sub
        Dim enabled As Boolean = EditTextBox.Text.Trim <> "" AndAlso Not OnFill
        If enabled <> mIsEndEditEnabled Then
            ' The button is updated only while an EndEditButton is assigned.
            mIsEndEditEnabled = enabled
            If EndEditButton IsNot Nothing Then
                EndEditButton.Enabled = enabled
            End If
            RaiseEvent EditButtonsEnabledChanged(Me, Me)
        End If
    End Sub
#End Region

#Region "End Edit"
    ''' <summary>
    ''' Commits the editor text. For the new-entry row it appends a ListBoxItem and selects it,
    ''' which reloads the editor through SetText; end edit is then re-evaluated under mOnFill so it
    ''' ends disabled. For an existing row it renames the selected item through the Text setter,
    ''' keeping the caret in place. The text itself is not checked here; the button's gate is
    ''' non-blank text.
    ''' </summary>
    Public Sub EndEdit()
        If EditTextBox IsNot Nothing Then
            Dim Item As ListBoxItem
            If IsNewEntry Then
                Item = New ListBoxItem(EditTextBox.Text)
                Me.Add(Item)
                Me.SelectedIndex = Me.Items.Count - 1
                mOnFill = True
                EnableEndEditButton()
                mOnFill = False
            Else
                Dim i As Integer = EditTextBox.SelectionStart
                Me.Text = EditTextBox.Text
                EditTextBox.SelectionStart = i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like EndEdit, but appends the given object (wrapped by Add) for the new-entry row; for an
    ''' existing row the editor text is still what gets written, and Item is not used.
    ''' </summary>
    Public Sub EndEdit(ByVal Item As Object)
        If IsNewEntry Then
            Me.Add(Item)
            Me.SelectedIndex = Me.Items.Count - 1
            mOnFill = True
            EnableEndEditButton()
            mOnFill = False
        Else
            If EditTextBox IsNot Nothing Then
                Dim i As Integer = EditTextBox.SelectionStart
                Me.Text = EditTextBox.Text
                EditTextBox.SelectionStart = i
            End If
        End If
    End Sub
#End Region

#Region "MoveUp/Down"

    Private WithEvents mUpButton As Button
    <Category("Advanced")> _
    Public Property UpButton() As Button
        Get
            Return mUpButton
        End Get
        Set(ByVal value As Button)
            mUpButton = value
        End Set
    End Property
    Private WithEvents mDownButton As Button
    <Category("Advanced")> _
    Public Property DownButton() As Button
        Get
            Return mDownButton
        End Get
        Set(ByVal value As Button)
            mDownButton = value
        End Set
    End Property

    ''' <summary>
    ''' Moves only when the click arguments are not cancelled.
    ''' </summary>
    Private Sub mDownButton_Click(sender As Object, e As NorlaRix.Control.Bar.CommandItemArgs) Handles mDownButton.Click
        If Not e.Cancel Then
            MoveDown()
        End If
    End Sub

    Private Sub mUpButton_Click(sender As Object, e As NorlaRix.Control.Bar.CommandItemArgs) Handles mUpButton.Click
        If Not e.Cancel Then MoveUp()
    End Sub

    ''' <summary>
    ''' True during MoveUp and MoveDown so SetText leaves the editor alone while items are removed
    ''' and reinserted.
    ''' </summary>
    Public IsOnMove As Boolean

    Public Function MoveUp() As Boolean
        Return MoveUp(Me.SelectedIndex)
    End Function
    ''' <summary>
    ''' Moves the row up one place. And binds tighter than OrElse, so the test reads (Index &gt; 0
    ''' without a new-entry row) or (Index &gt; 1 with one): with the row pinned, index 2 moves to 1
    ''' and index 1 returns the default False. It moves SelectedItem, so Index must be the selected
    ''' row.
    ''' </summary>
    Public Function MoveUp(ByVal Index As Integer) As Boolean
        If Index > 0 And Not HasNewEntryItem OrElse Index > 1 And HasNewEntryItem Then
            Me.IsOnMove = True
            Dim Item As Object = SelectedItem
            Me.Items.RemoveAt(Index)
            Me.Items.Insert(Index - 1, Item)
            Me.SelectedIndex = Index - 1
            Me.IsOnMove = False
            Return True
        End If
    End Function

    Public Function MoveDown() As Boolean
        Return MoveDown(Me.SelectedIndex)
    End Function
    ''' <summary>
    ''' Moves the row down one place unless it is last. There is no new-entry check; on the button
    ''' path the pinned row stays put only because DownEnabled is False while it is selected. Like
    ''' MoveUp it moves SelectedItem, so Index must be the selected row.
    ''' </summary>
    Public Function MoveDown(ByVal Index As Integer) As Boolean
        If Index < Me.Items.Count - 1 Then
            Me.IsOnMove = True
            Dim Item As Object = Me.SelectedItem
            Me.Items.RemoveAt(Index)
            Me.Items.Insert(Index + 1, Item)
            Me.SelectedIndex = Index + 1
            Me.IsOnMove = False
            Return True
        End If
    End Function

#End Region

#Region "Cmd Buttons"

    Private WithEvents mNewButton As Button
    <Category("Advanced")> _
    Public Property NewButton() As Button
        Get
            Return mNewButton
        End Get
        Set(ByVal value As Button)
            mNewButton = value
        End Set
    End Property

    ''' <summary>
    ''' Selects the new-entry row, which runs the selection flow above, and focuses the editor for
    ''' typing.
    ''' </summary>
    Private Sub mNewButton_Click(sender As Object, e As NorlaRix.Control.Bar.CommandItemArgs) Handles mNewButton.Click
        If Not e.Cancel AndAlso HasNewEntryItem Then
            Me.SelectedIndex = 0
            If EditTextBox IsNot Nothing Then
                EditTextBox.Focus()
            End If
        End If
    End Sub
    Private WithEvents mDeleteButton As Button
    <Category("Advanced")> _
    Public Property DeleteButton() As Button
        Get
            Return mDeleteButton
        End Get
        Set(ByVal value As Button)
            mDeleteButton = value
        End Set
    End Property
    ''' <summary>
    ''' Deletes the selected row; Remove then reselects a neighbour.
    ''' </summary>
    Private Sub mDeleteButton_Click(sender As Object, e As NorlaRix.Control.Bar.CommandItemArgs) Handles mDeleteButton.Click
        If Not e.Cancel Then
            Remove()
        End If
    End Sub
    Private WithEvents mEndEditButton As Button
    <Category("Advanced")> _
    Public Property EndEditButton() As Button
        Get
            Return mEndEditButton
        End Get
        Set(ByVal value As Button)
            mEndEditButton = value
        End Set
    End Property
    ''' <summary>
    ''' Commits the editor through EndEdit unless the click is cancelled.
    ''' </summary>
    Private Sub mEndEditButton_Click(sender As Object, e As NorlaRix.Control.Bar.CommandItemArgs) Handles mEndEditButton.Click
        If Not e.Cancel Then
            EndEdit()
        End If
    End Sub

#End Region

#Region "IsValid"
    Private mHasNewEntryItem As Boolean
    ''' <summary>
    ''' Must be set before Clear or Fill to get row 0; the drawing, moving and enable rules read it
    ''' live, treating index 0 as the new-entry row whenever it is True.
    ''' </summary>
    <Category("Advanced")> Public Property HasNewEntryItem() As Boolean
        Get
            Return mHasNewEntryItem
        End Get
        Set(ByVal value As Boolean)
            mHasNewEntryItem = value
        End Set
    End Property
    Private mIsNewEntry As Boolean
    ''' <summary>
    ''' Set by the SelectedIndexChanged handler when row 0 of a new-entry list is selected; EndEdit
    ''' and SetText branch on it.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property IsNewEntry() As Boolean
        Get
            Return mIsNewEntry
        End Get
    End Property
    Private mIsNewEnabled As Boolean
    ''' <summary>
    ''' True on other rows and after Clear adds the new-entry row, False while that row is selected;
    ''' OnSelectedIndexChanged uses it to stop a reselect of row 0 from raising events.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property NewEnabled() As Boolean Implements IEnabledEditorButtons.NewEnabled
        Get
            Return mIsNewEnabled
        End Get
    End Property
    Private mIsEditEnabled As Boolean
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property EditEnabled() As Boolean Implements IEnabledEditorButtons.EditEnabled
        Get
            Return mIsEditEnabled
        End Get
    End Property
    Private mIsDeleteEnabled As Boolean
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property DeleteEnabled() As Boolean Implements IEnabledEditorButtons.DeleteEnabled
        Get
            Return mIsDeleteEnabled
        End Get
    End Property
    ''' <summary>
    ''' Reports the last EnableEndEditButton result rather than a flag set by the selection handler.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property EndEditEnabled() As Boolean Implements IEnabledEditorButtons.EndEditEnabled
        Get
            Return mIsEndEditEnabled
        End Get
    End Property
    Private mIsUpEnabled As Boolean
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property UpEnabled() As Boolean Implements IEnabledEditorButtons.UpEnabled
        Get
            Return mIsUpEnabled
        End Get
    End Property
    Private mIsDownEnabled As Boolean
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property DownEnabled() As Boolean Implements IEnabledEditorButtons.DownEnabled
        Get
            Return mIsDownEnabled
        End Get
    End Property
    ''' <summary>
    ''' Raised with the list itself as the flag source whenever a button flag changes.
    ''' </summary>
    Event EditButtonsEnabledChanged(ByVal sender As Object, ByVal e As IEnabledEditorButtons)
#End Region

#Region "Clear"
    ''' <summary>
    ''' Empties the items and re-adds the new-entry row when HasNewEntryItem is set and NewEntryText
    ''' is non-empty (Nothing counts as empty in this comparison), enabling New. If the selected
    ''' index moved, it calls the base OnSelectedIndexChanged directly, bypassing this class's
    ''' override, so no redirect or veto occurs but the handler still recomputes the flags.
    ''' </summary>
    Public Overloads Sub Clear()
        Dim Index As Integer = Me.SelectedIndex
        MyBase.Items.Clear()
        If HasNewEntryItem Then
            If NewEntryText > "" Then
                Me.Add(NewEntryText)
                mIsNewEnabled = True
            End If
        End If
        If Index <> Me.SelectedIndex Then
            MyBase.OnSelectedIndexChanged(New System.EventArgs)
        End If
    End Sub
#End Region

#Region "Selected"
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return Items.Count = 0
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property IsFirstSelected() As Boolean
        Get
            Return Me.SelectedIndex = 0
        End Get
    End Property
    ''' <summary>
    ''' On an empty list with no selection this is True, since -1 equals Count - 1.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property IsLastSelected() As Boolean
        Get
            Return Me.SelectedIndex = Items.Count - 1
        End Get
    End Property
#End Region

#Region "SelectFirst"
    Public Sub SelectFirst()
        If Not IsEmpty Then Me.SelectedIndex = 0
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Renames the selected row. OnTextSwitch makes the selection events caused by the rename skip
    ''' OnSelectedIndexChanged's logic. A selected ListBoxItem has its Text set; with no ListBoxItem
    ''' selected, the base text is reassigned its own value and no item changes.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            OnTextSwitch = True
            Dim Item As Object = FirstSelectedItem
            If Item Is Nothing Then
                MyBase.Text = Me.Text
            Else
                If TypeOf (Item) Is ListBoxItem Then
                    CType(Item, ListBoxItem).Text = value
                Else
                    Me.Text(SelectedIndex) = value
                End If
            End If
            OnTextSwitch = False
        End Set
    End Property

    ''' <summary>
    ''' Replaces the row at Index with a plain string: inserting after it and then removing the old
    ''' row leaves the new text at Index, e.g. A,B,C with Text(1)="X" gives A,B,X,C then A,X,C.
    ''' Index is then reselected.
    ''' </summary>
    Public Shadows Property Text(ByVal Index As Integer) As String
        Get
            Return Me.Items(Index).ToString()
        End Get
        Set(ByVal value As String)
            Me.Items.Insert(Index + 1, value)
            Me.Items.RemoveAt(Index)
            SelectedIndex = Index
        End Set
    End Property
#End Region

#Region "Remove"
    Public Overloads Sub Remove()
        Remove(Me.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Negative indexes (no selection) are ignored. After removal the same index is selected, now
    ''' the next row, or the new last row if the end was removed; removing index 2 of 3 selects 1,
    ''' and removing the only row selects -1.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Index As Integer)
        If Index < 0 Then Exit Sub
        Me.Items.RemoveAt(Index)
        If Me.Items.Count > Index Then
            Me.SelectedIndex = Index
        Else
            Me.SelectedIndex = Me.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' First tries the collection's own Remove; if the count did not drop, it scans for a row that
    ''' is the same reference, or a ListBoxItem whose Tag is that reference, and removes the first
    ''' one found. Selection is not adjusted. Exiting straight after removal keeps the For Each from
    ''' continuing over the changed collection.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Item As Object)
        Dim Items As Integer = Me.Items.Count
        Me.Items.Remove(Item)
        If Items = Me.Items.Count Then
            For Each im As Object In Me.Items
                If im Is DirectCast(Item, Object) Then
                    Me.Items.Remove(Item)
                    Exit Sub
                ElseIf TypeOf (im) Is ListBoxItem AndAlso CType(im, ListBoxItem).Tag Is Item Then
                    Me.Items.Remove(im)
                    Exit Sub
                End If
            Next
        End If
    End Sub
#End Region

#Region "Count"
    Public ReadOnly Property Count() As Integer
        Get
            Return Items.Count
        End Get
    End Property
#End Region

#Region "Undo"
    ''' <summary>
    ''' Restores a snapshot: the index is selected first so the Text setter that follows renames
    ''' that row.
    ''' </summary>
    Public Sub UnDo(ByVal Item As cc.NorlaRix.Control.UnDo.IUnDoInfo) Implements UnDo.IUndoableObject.UnDo
        Dim Info As UnDoInfo = DirectCast(Item.Value, UnDoInfo)

        SelectedIndex = Info.Index
        Text = Info.Text
    End Sub


    Private mUnDoText As String
    Public Property UnDoText As String Implements UnDo.IUndoableObject.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(value As String)
            mUnDoText = value
        End Set
    End Property

    Private mUnDoMaster As cc.NorlaRix.Control.UnDo.UnDoMaster
    ''' <summary>
    ''' Assigning a master turns undo tracking on; Nothing turns it off.
    ''' </summary>
    Public Property UnDoMaster As cc.NorlaRix.Control.UnDo.UnDoMaster Implements UnDo.IUndoableObject.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(value As cc.NorlaRix.Control.UnDo.UnDoMaster)
            mUnDoMaster = value
            HasUnDo = value IsNot Nothing
        End Set
    End Property

    ''' <summary>
    ''' Snapshot of selection and text. IsChanged reads its arguments late-bound, so both must
    ''' expose Index and Text, and it reports a change when either differs.
    ''' </summary>
    Private Class UnDoInfo
        Implements UnDo.IUnDoComparer
        Public Text As String
        Public Index As Integer

        Public Function IsChanged(ValueA As Object, ValueB As Object) As Boolean Implements UnDo.IUnDoComparer.IsChanged
            Return Not (ValueA.Index = ValueB.Index AndAlso ValueA.Text = ValueB.Text)
        End Function
    End Class

    ''' <summary>
    ''' Mirrors whether UnDoMaster is assigned, so focus changes take no snapshots without one.
    ''' </summary>
    Private HasUnDo As Boolean
    ''' <summary>
    ''' True inside the Text setter; makes OnSelectedIndexChanged ignore the item swaps a rename
    ''' causes.
    ''' </summary>
    Private OnTextSwitch As Boolean
    Private Overloads Sub ListBox_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        UpDateUndo(True)
    End Sub

    Private Sub ListBox_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        UpDateUndo(False)
    End Sub


    ''' <summary>
    ''' Takes a snapshot of the selected index and text and hands it to the master as the before
    ''' state on focus gain or the after state on focus loss; the same object is passed as both
    ''' arguments.
    ''' </summary>
    Private Sub UpDateUndo(IsGot As Boolean)
        If HasUnDo Then
            Dim Item As New UnDoInfo
            Item.Index = SelectedIndex
            Item.Text = Text
            If IsGot Then
                UnDoMaster.SetBefore(Me, Item, Item)
            Else
                UnDoMaster.SetAfter(Me, Item, Item)
            End If
        End If
    End Sub
#End Region

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Me.SelectedIndexChanged

    End Sub
End Class
End Namespace
