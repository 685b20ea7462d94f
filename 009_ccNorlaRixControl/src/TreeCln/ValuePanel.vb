' A user control that edits one level of a tree collection. A list box shows the entries of the
' bound ITreeCln, a text box edits the text of the selected entry, and buttons (mirrored by a
' context menu) create, save, delete, copy, paste and reorder entries. Fill attaches the owning
' editor and loads the list, and list selection changes are first offered for veto through
' SelectedItemChanging and then reported through SelectedItemChanged, ItemSelected and
' AfterSelectionChange. A private dirty flag raises Changed only while it is clear and is reset by
' fill, clear, save and selection. The panel collapses to the text box alone or expands to show
' list and buttons, and with an undo master set, entering and leaving the panel record that state
' so UnDo can restore it.
Option Strict Off

Imports System.ComponentModel
Imports cc.NorlaRix.Control.Bar

Namespace TreeCln
Public Class ValuePanel
    Implements ITreeClnEditorValuePanel

#Region " Members"

    ''' <summary>
    ''' Highlight colour for the focused text box; it is set to Khaki in Fill and applied in
    ''' TextBox1_GotFocus, so before Fill it is the default empty Color.
    ''' </summary>
    Private FocusBackColor As Color

    ''' <summary>
    ''' True only while Update refills the list, so ListBox1_SelectedIndexChanged raises
    ''' SelectedItemChanged but not ItemSelected for that refill.
    ''' </summary>
    Private OnUpdate As Boolean

    Private CollapseBackColor As Color

#End Region

#Region " Properties"

#Region " AutoComleteList"

    Private mAutoComleteList As ArrayList

    ''' <summary>
    ''' List of predefined items for AutoComplete part of TextBox.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AutoComleteList() As ArrayList Implements ITreeClnEditorValuePanel.AutoComleteList
        Get
            ' Created lazily on first read, and creation also switches autocomplete on; after the
            ' setter is given Nothing, any later read of this property turns autocomplete back on
            ' with a fresh empty list.
            If mAutoComleteList Is Nothing Then
                mAutoComleteList = New ArrayList
                TextBox1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                TextBox1.AutoCompleteList = mAutoComleteList
            End If
            Return mAutoComleteList
        End Get
        Set(ByVal Value As ArrayList)
            ' Assigning Nothing disables autocomplete; any non-null list, even an empty one,
            ' enables SuggestAppend on the text box.
            mAutoComleteList = Value
            TextBox1.AutoCompleteList = Value
            If Value Is Nothing Then
                TextBox1.AutoCompleteMode = AutoCompleteMode.None
            Else
                TextBox1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If
        End Set
    End Property
#End Region '/AutoComleteList

#Region " IsExpanded"

    ''' <summary>
    ''' Starts True so a new panel counts as expanded; FirstDone lets the first Expand call run
    ''' anyway.
    ''' </summary>
    Private mIsExpanded As Boolean = True

    ''' <summary>
    ''' Gets if current ValuePanel is expanded or collapsed.
    ''' </summary>
    Public ReadOnly Property IsExpanded() As Boolean
        Get
            Return mIsExpanded
        End Get
    End Property

#End Region '/IsExpanded

#Region " MoveButtonsAlignment"

    ''' <summary>
    ''' The setter only stores the value; buttons move on the next MoveReorderButtons, which runs on
    ''' list resize and in DoLayout. The default Top leaves the buttons at their designed positions.
    ''' </summary>
    Private mMoveButtonsAlignment As VerticalAlignment

    ''' <summary>
    ''' Gets or sets if the up and down buttonss are vertically at the top, bottom or center.
    ''' </summary>
    Public Property MoveButtonsAlignment() As VerticalAlignment
        Get
            Return mMoveButtonsAlignment
        End Get
        Set(ByVal Value As VerticalAlignment)
            mMoveButtonsAlignment = Value
        End Set
    End Property
#End Region '/MoveButtonsAlignment

#Region " Parent"

    Private mTreeCln As ITreeCln

    ''' <summary>
    ''' Gets the associated <see cref="ITreeCln">TreeCln</see> object.
    ''' </summary>
    Public ReadOnly Property TreeCln() As ITreeCln
        Get
            Return mTreeCln
        End Get
    End Property

#End Region '/Parent

#Region " Splitter"

    Private mSplitter As Splitter

    ''' <summary>
    ''' Gets or sets if Splitter belonging to ValuePanel.
    ''' </summary>
    Friend Property Splitter() As Splitter
        Get
            Return mSplitter
        End Get
        Set(ByVal Value As Splitter)
            mSplitter = Value
        End Set
    End Property

#End Region '/Splitter

#Region " Focus, IsEmpty, Control"

    ''' <summary>
    ''' Sets the focus to the TextBox.
    ''' </summary>
    Public Shadows Sub Focus() Implements ITreeClnEditorValuePanel.Focus
        ' Shadows Control.Focus and sends focus straight to the text box, whose GotFocus handler
        ' asks the owning editor to expand.
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Gets if the ValuePanel has no value.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean Implements ITreeClnEditorValuePanel.IsEmpty
        Get
            ' While a list edit-item selection is pending, emptiness means row 0 (the new-entry
            ' row that DoInsert selects) is chosen; otherwise it means the text box is empty.
            If OnEditItemSelected Then
                Return ListBox1.SelectedIndex = 0
            Else
                Return TextBox1.IsEmpty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets the ValuePanel as Control.
    ''' </summary>
    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements ITreeClnEditorValuePanel.Control
        Get
            Return Me
        End Get
    End Property

#End Region '/Focus, IsEmpty, Control

#Region " TexBoxReadOnly, TexBoxEnabled"

    ''' <summary>
    ''' Gets or sets if TextBox wher user can edit text of value, is readonly.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean Implements ITreeClnEditorValuePanel.ReadOnly
        Get
            Return TextBox1.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            TextBox1.ReadOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets if Text od Value can be edited.
    ''' </summary>
    Public Property Enabled() As Boolean Implements ITreeClnEditorValuePanel.Enabled
        Get
            Return TextBox1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            TextBox1.Enabled = Value
        End Set
    End Property
#End Region '/TexBoxReadOnly, TexBoxEnabled

#End Region

#Region " Methods"

#Region " Fill, Clear"

    Private NewDone As Boolean

#Region " Fill"

    ''' <summary>
    ''' ParentEditor is declared WithEvents, so this assignment also hooks ClipboardChanged. It must
    ''' come before DoLayout, which reads ParentsEditor through it; InitMenu builds the context menu
    ''' only if it has no items yet.
    ''' </summary>
    Public Overloads Sub Fill(ByVal Parent As ITreeClnEditor)
        ParentEditor = Parent
        DoLayout()
        InitMenu()
        FocusBackColor = Color.Khaki
    End Sub

    ''' <summary>
    ''' Fills ValuePanel with given TreeCln.
    ''' </summary>
    Public Overloads Sub Fill(ByVal Parent As ITreeClnEditor, ByVal TreeCln As ITreeCln) Implements ITreeClnEditorValuePanel.Fill
        ' Order matters: the editor is attached first, then the tree is stored, then the private
        ' Fill reads both.
        Fill(Parent)
        mTreeCln = TreeCln
        Fill()
    End Sub

    ''' <summary>
    ''' Requires ParentsEditor to be non-null, since NewEntryText is read from it without a check.
    ''' The list is filled from the tree's items with its active item preselected, and the dirty
    ''' flag is cleared without raising Changed.
    ''' </summary>
    Private Overloads Sub Fill()
        ListBox1.NewEntryText = ParentsEditor.NewEntryText
        If TreeCln Is Nothing Then
            ListBox1.Clear()
        Else
            ListBox1.Fill(TreeCln.ToArray, TreeCln.ActiveItem)
        End If
        mIsChanged = False
    End Sub

#End Region '/Fill

#Region " Clear"

    ''' <summary>
    ''' Clears everything.
    ''' </summary>
    Public Sub Clear() Implements ITreeClnEditorValuePanel.Clear
        ' Clearing TextBox1.Tag makes ActiveItem return Nothing; the flag is reset without raising
        ' Changed.
        mTreeCln = Nothing
        ListBox1.Clear()
        TextBox1.Text = ""
        TextBox1.Tag = Nothing
        mIsChanged = False
    End Sub

#End Region '/Clear

#End Region '/Fill, Clear


#Region " SelectItem"

    ''' <summary>
    ''' Selects the ITem identified with Id
    ''' </summary>
    Public Function SelectItem(ByVal IdNum As Long) As ITreeClnItem
        ' The item is looked up through the tree's indexer by id, and the list row is then found
        ' by text, not by identity. With duplicate texts the first matching row is selected, and
        ' the item is still returned when no row matches.
        If Not TreeCln Is Nothing Then
            Dim Item As ITreeClnItem = TreeCln(IdNum)
            If Not Item Is Nothing Then
                For i As Integer = 0 To ListBox1.Items.Count - 1
                    If ListBox1.Items(i).Text.Equals(Item.Text) Then
                        ListBox1.SelectedIndex = i
                        Exit For
                    End If
                Next
                Return Item
            End If
        End If
        Return Nothing
    End Function

#End Region '/SelectItem

#Region " BackColor"

    ''' <summary>
    ''' Same value as the base BackColor; the overload only places the property in the designer's
    ''' Advanced category.
    ''' </summary>
    <Category("Advanced")> _
    Public Overloads Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
        End Set
    End Property

#End Region

#Region " Update"

    ''' <summary>
    ''' Listeners can veto the refresh through SelectedItemChanging; without a bound tree nothing is
    ''' reloaded.
    ''' </summary>
    Public Overloads Sub Update() Implements ITreeClnEditorValuePanel.Update
        Dim e As New TreeClnCancelEventArgs(Parent)
        RaiseEvent SelectedItemChanging(Me, e)
        If Not e.Cancel Then
            OnUpdate = True
            If TreeCln IsNot Nothing Then ListBox1.Fill(TreeCln.ToArray, TreeCln.ActiveItem)
            OnUpdate = False
        End If
    End Sub

#End Region '\Update

#Region " Save"

    ''' <summary>
    ''' Saves changes to TreeCln.
    ''' </summary>
    ''' <returns>Returns True on success</returns>
    Public Function Save() As Boolean Implements ITreeClnEditorValuePanel.Save
        ' Acts only when the save button is enabled and edits are pending. The text is added to
        ' the suggestions first, the flag is cleared (without raising Changed) before the button
        ' click runs ButtonSave_Click, and Saved follows. Both paths return True.
        If ButtonSave.Enabled AndAlso IsChanged Then
            AutoComplete()
            mIsChanged = False
            ButtonSave.DoClick()
            RaiseEvent Saved(Me, New TreeClnCancelEventArgs(ParentEditor))
            Return True
        End If
        Return True
    End Function

#End Region '/Save

#Region " ActiveItem"

    ''' <summary>
    ''' Gets or Sets ActiveItem of ValuePanel.
    ''' </summary>
    Public Property ActiveItem() As ITreeClnItem Implements ITreeClnEditorValuePanel.ActiveItem
        Get
            ' The active item lives in TextBox1.Tag; Nothing when no item is attached.
            Return CType(TextBox1.Tag, ITreeClnItem)
        End Get
        Set(ByVal Value As ITreeClnItem)
            ' Nothing clears the text box and its item. Otherwise the selected list row is renamed
            ' to the item's text, and the item and its text go into the text box. A real text
            ' change fires TextChanged, which sets the flag and raises Changed, so the DoChanged
            ' call below adds no second Changed. With equal text, DoChanged raises it if the flag
            ' is clear.
            If Value Is Nothing Then
                TextBox1.Tag = Nothing
                TextBox1.Clear()
            Else
                ListBox1.Text(ListBox1.SelectedIndex) = Value.Text
                TextBox1.Tag = Value
                TextBox1.Text = Value.Text
            End If
            DoChanged()
        End Set
    End Property

#End Region '/ActiveItem

    ''' <summary>
    ''' Inserts a new entry into the TreeCln.
    ''' </summary>
    Public Sub DoInsert() Implements ITreeClnEditorValuePanel.DoInsert
        ' Row 0 is the new-entry row; a later save sees IsNewEntry and adds a new tree item.
        ListBox1.SelectedIndex = 0
    End Sub


    Private Function SelectedItem() As ITreeClnItem
        ' Nothing for an empty list or the new-entry row; otherwise the list's Text is converted
        ' to Long and used as the tree id.
        If ListBox1.IsEmpty OrElse ListBox1.IsNewEntry Then Return Nothing Else Return TreeCln(CType(ListBox1.Text, Long))
    End Function


#End Region 'Propertries


#Region " Events"

#Region " ItemSelected"

    ''' <summary>
    ''' Raised when SelectedIndex of ListBox is changed.
    ''' </summary>
    Public Event ItemSelected(ByVal sender As Object, ByVal e As TreeClnEventArgs) Implements ITreeClnEditorValuePanel.ItemSelected

#End Region '/ItemSelected

#Region " ItemRemoved"

    Public Event ItemRemoved(ByVal sender As Object, ByVal e As TreeClnEventArgs) Implements ITreeClnEditorValuePanel.ItemRemoved

#End Region '/ItemRemoved

#Region " AfterSelectionChanged"

    Public Event AfterSelectionChange(ByVal sender As Object, ByVal e As TreeClnItemEventArgs) Implements ITreeClnEditorValuePanel.AfterSelectionChange

#End Region '/AfterSelectionChanged

#Region " SelectedItemChanging, SelectedItemChanged"


    ''' <summary>
    ''' Cancelable; raised by Update, by ButtonSave_Click for existing entries and by the list's
    ''' SelectedIndexChanging, so one listener can block all three.
    ''' </summary>
    Public Event SelectedItemChanging(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditorValuePanel.SelectedItemChanging
    Public Event SelectedItemChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs) Implements ITreeClnEditorValuePanel.SelectedItemChanged

#End Region '/SelectedItemChanging, SelectedItemChanged

#Region " GotFocus, LostFocus"
    ''' <summary>
    ''' Raised when Focus gets entered.
    ''' </summary>
    Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)
    Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As EventArgs)

#End Region '/GotFocus, LostFocus


#Region " HeightOptimized"

    ''' <summary>
    ''' Raised wehn height of ValuePanel is optimized.
    ''' </summary>
    Public Event HeightOptimized(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditorValuePanel.HeightOptimized

#End Region '/HeightOptimized

#Region " AfterMenuStripInitialized"

    ''' <summary>
    ''' Raised once, right after InitMenu first fills the context menu, so listeners can add their
    ''' own items.
    ''' </summary>
    Public Event AfterMenuStripInitialized(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Menu.ContextMenuEventArgs) Implements ITreeClnEditorValuePanel.AfterMenuStripInitialized

#End Region '/AfterMenuStripInitialized

#End Region '/Events

#Region " Helpers"

#Region "ITreeClnEditorValuePanel Properties"

#Region " Clipboard"

#Region " ParentEditor"

    ''' <summary>
    ''' Assigned in Fill; being WithEvents, reassigning it detaches the old editor's
    ''' ClipboardChanged handler and attaches the new one.
    ''' </summary>
    Private WithEvents ParentEditor As ITreeClnEditor

    Private Sub ParentEditor_ClipboardChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs) Handles ParentEditor.ClipboardChanged
        ' Paste is offered only when the editor's clipboard holds an item and the list's New
        ' button is enabled, the same condition under which new entries may be created.
        ButtonPaste.Enabled = e.Editor.Clipboard IsNot Nothing AndAlso ListBox1.NewButton.Enabled
    End Sub

    Private Sub Buttons_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCopy.FontChanged, ButtonPaste.FontChanged, ButtonSave.FontChanged
        ' Pins the copy, paste and save buttons to 8.25 pt regular whenever their font changes;
        ' sender is Object, so the font assignment is late-bound, which Option Strict Off permits.
        sender.font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular, GraphicsUnit.Point)
    End Sub

#End Region '/ParentEditor

#End Region '/Clipboard

#Region " Parent"

    Public ReadOnly Property Parent() As ITreeClnEditor Implements ITreeClnEditorValuePanel.Parent
        Get
            Return ParentEditor
        End Get
    End Property

#End Region '/Parent

#Region " IsValid"

    ''' <summary>
    ''' Backing field of mIsChanged; read and written only through that property.
    ''' </summary>
    Private mmIsChanged As Boolean

    Private Property mIsChanged() As Boolean
        Get
            Return mmIsChanged
        End Get
        Set(ByVal Value As Boolean)
            ' DoChanged runs before the store, so it still sees the old value: False to True
            ' raises Changed, True to True does not, and setting False never raises.
            If Value Then DoChanged()
            mmIsChanged = Value
        End Set
    End Property

    Public ReadOnly Property IsChanged() As Boolean Implements ITreeClnEditorValuePanel.IsChanged
        Get
            Return mIsChanged
        End Get
    End Property

    ''' <summary>
    ''' Raises Changed only while no changes are pending. Callers such as delete, move and paste
    ''' call it without setting the flag, so two moves in a row raise Changed twice.
    ''' </summary>
    Private Sub DoChanged()
        If Not IsChanged Then RaiseEvent Changed(Me, New TreeClnEventArgs(Parent))
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Programmatic text set while the list is filling does not count as an edit.
        If Not ListBox1.OnFill Then mIsChanged = True
    End Sub

#End Region '/IsValid

#End Region '/ITreeClnEditorValuePanel Properties

#Region " Handeles"

#Region "ButtonDelete_Click"

    Private Sub ButtonDelete_Click(ByVal sender As Object, ByVal e As CommandItemArgs) Handles ButtonDelete.Click
        ' A declined prompt cancels the button's click; on confirmation the item held in
        ' TextBox1.Tag is removed from the tree.
        e.Cancel = LöschAbfrage() <> MsgBoxResult.Yes
        If Not e.Cancel Then
            TreeCln.Remove(TextBox1.Tag)
            RaiseEvent ItemRemoved(Me, New TreeClnEventArgs(ParentEditor))
            DoChanged()
        End If
    End Sub

    ''' <summary>
    ''' Leaf items are deleted without asking (Yes is returned). Only items with children prompt,
    ''' with text chosen by cc.To.Language from German, Italian and English versions; the child
    ''' count, for example 3, is appended only when a child editor exists to name those children.
    ''' </summary>
    Private Function LöschAbfrage() As MsgBoxResult
        Dim Item As ITreeClnItem = CType(ListBox1.FirstSelectedTag, ITreeClnItem)
        If Not Item Is Nothing AndAlso Not Item.Items Is Nothing AndAlso Item.Items.Count <> 0 Then
            Dim Msg As String = cc.To.Language("Willst du das Element " & ParentEditor.ItemCaption & " löschen", _
                "Vuoi annullare l' elemento " & ParentEditor.ItemCaption, "Do you want to delete the " & ParentEditor.ItemCaption)
            If Not ParentEditor.ChildEditor Is Nothing Then
                Msg &= vbCrLf & vbCrLf & cc.To.Language("Anzahl Untereinträge ", "Numero di elementi contenuti ", "Numbero of child elements ") & ParentEditor.ChildEditor.ItemsCaption & ": " & Item.Items.Count.ToString
            End If
            Return MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
        Else
            Return MsgBoxResult.Yes
        End If
    End Function

#End Region '/ButtonDelete_Click

#Region "ButtonSave_Click"

    ''' <summary>
    ''' Re-entrancy guard: a click that arrives while a save is running (from EndEdit or from event
    ''' listeners) is ignored.
    ''' </summary>
    Private OnSave As Boolean

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bar.CommandItemArgs) Handles ButtonSave.Click
        Dim Item As ITreeClnItem
        Dim args As TreeClnCancelEventArgs
        If Not OnSave Then
            OnSave = True

            ' New-entry row: a tree item is added and named. Only the first item ever created or
            ' pasted by this panel (NewDone is shared with paste) becomes the tree's active item.
            ' The list ends editing with the new item and the click args are marked cancelled.
            If ListBox1.IsNewEntry Then
                Item = TreeCln.Add
                Item.Text = TextBox1.Text
                If Not NewDone Then
                    TreeCln.ActiveItem = Item
                    NewDone = True
                End If
                ListBox1.EndEdit(Item)
                e.Cancel = True
            Else
                ' Existing row: listeners may veto through SelectedItemChanging; otherwise the
                ' item tagged on the first selected row is renamed and both change events follow.
                args = New TreeClnCancelEventArgs(Me.Parent)
                RaiseEvent SelectedItemChanging(Me, args)
                If Not args.Cancel Then
                    Item = CType(ListBox1.FirstSelectedTag, ITreeClnItem)
                    If Not Item Is Nothing Then
                        Item.Text = TextBox1.Text
                        RaiseEvent SelectedItemChanged(Me, New TreeClnEventArgs(Me.Parent))
                        RaiseEvent ItemSelected(Me, New TreeClnEventArgs(Me.Parent))
                    End If
                End If
            End If

            OnSave = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the current text to the suggestions at most once, then reassigns the list so the text
    ''' box picks it up. The mode check comes first, so with autocomplete off the lazy getter is
    ''' never read and no list is created.
    ''' </summary>
    Private Sub AutoComplete()
        If TextBox1.AutoCompleteMode <> AutoCompleteMode.None AndAlso Not AutoComleteList.Contains(TextBox1.Text) Then
            AutoComleteList.Add(TextBox1.Text)
            TextBox1.AutoCompleteList = AutoComleteList
        End If
    End Sub

#End Region '/ButtonSave_Click

#Region " ButtonUp_Click, ButtonDown_Click"

    ''' <summary>
    ''' Row 0 of the list is the new-entry row, so list row 3 is tree position 2; the same offset
    ''' applies to MoveDown.
    ''' </summary>
    Private Sub ButtonUp_Click(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bar.CommandItemArgs) Handles ButtonUp.Click
        TreeCln.MoveUp(ListBox1.SelectedIndex - 1)
        DoChanged()
    End Sub

    Private Sub ButtonDown_Click(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bar.CommandItemArgs) Handles ButtonDown.Click
        TreeCln.MoveDown(ListBox1.SelectedIndex - 1)
        DoChanged()
    End Sub

#End Region '/ButtonUp_Click, ButtonDown_Click


#Region " ButtonCopy_Click"

    Private Sub ListBox1_EditButtonsEnabledChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Standard.IEnabledEditorButtons) Handles ListBox1.EditButtonsEnabledChanged
        ' Copy is possible only when the list is not in edit mode and the selection is a real
        ' item, so TextBox1.Tag holds something to clone.
        ButtonCopy.Enabled = Not e.EndEditEnabled AndAlso Not ListBox1.IsNewEntry
    End Sub

    Private Sub ButtonCopy_Click(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bar.CommandItemArgs) Handles ButtonCopy.Click
        Dim Item As ITreeClnItem = CType(TextBox1.Tag, ITreeClnItem)
        ' A clone goes to the editor clipboard rather than the item itself, which ClipboardChanged
        ' then uses to enable paste.
        ParentEditor.Clipboard = Item.Clone
    End Sub

#End Region '/ButtonCopy_Click

#Region " ButtonPaste_Click"

    Private Sub ButtonPaste_Click(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bar.CommandItemArgs) Handles ButtonPaste.Click
        ' TreeCln.Paste returns the item actually inserted; that one is appended as the last list
        ' row and selected, e.g. with 5 rows index 4.
        Dim Item As ITreeClnItem = ParentEditor.Clipboard
        Item = TreeCln.Paste(Item)
        If Not NewDone Then
            TreeCln.ActiveItem = Item
            NewDone = True
        End If
        ListBox1.Add(Item)
        ListBox1.SelectedIndex = ListBox1.Count - 1
        DoChanged()
        DoPasteEvents(Item, Parent)
    End Sub

    ''' <summary>
    ''' Walks the pasted item's descendants depth first, making each child the active item of its
    ''' collection in turn and signalling Changed. Editor moves one level down per nesting depth and
    ''' is only passed along.
    ''' </summary>
    Private Sub DoPasteEvents(ByVal Item As ITreeClnItem, ByVal Editor As ITreeClnEditor)
        If Not Item.Items Is Nothing AndAlso Item.Items.Count <> 0 Then
            Editor = Editor.ChildEditor
            For Each SubItem As ITreeClnItem In Item.Items
                Item.Items.ActiveItem = SubItem
                DoChanged()
                If Not SubItem.Items Is Nothing AndAlso SubItem.Items.Count <> 0 Then
                    DoPasteEvents(SubItem, Editor)
                End If
            Next
        End If
    End Sub

#End Region '/ButtonPaste_Click

#Region " ListBox1_EditItemSelected"

    ''' <summary>
    ''' One-shot flag: set when the list selects its edit item and consumed by the next
    ''' SelectedIndexChanged, which then skips the change events; while set, IsEmpty is judged by
    ''' the list instead of the text box.
    ''' </summary>
    Private OnEditItemSelected As Boolean

    Private Sub ListBox1_EditItemSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.EditItemSelected
        OnEditItemSelected = True
    End Sub

#End Region '/ListBox1_EditItemSelected

#Region " ListBox1_SelectedIndexChanged"

    ''' <summary>
    ''' Forwards the list's cancelable selection change as SelectedItemChanging, so a listener's
    ''' Cancel keeps the old row selected.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ListBox1.SelectedIndexChanging
        Dim eCancel As TreeClnCancelEventArgs = New TreeClnCancelEventArgs(Parent)
        RaiseEvent SelectedItemChanging(Me, eCancel)
        e.Cancel = eCancel.Cancel
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If OnEditItemSelected Then
            OnEditItemSelected = False
        Else
            ' Layout of the editors' container is suspended while listeners react and resumed
            ' afterwards, so their changes are laid out in one pass.
            ParentsEditor.Control.SuspendLayout()
            Dim Eve As TreeClnEventArgs = New TreeClnEventArgs(Parent)
            If OnUpdate Then
                RaiseEvent SelectedItemChanged(Me, Eve)
            Else
                RaiseEvent SelectedItemChanged(Me, Eve)
                RaiseEvent ItemSelected(Me, Eve)
            End If
            ParentsEditor.Control.ResumeLayout()
        End If

        ' Raised on every selection change: with Nothing for the new-entry row, otherwise with the
        ' item currently held in TextBox1.Tag.
        If ListBox1.SelectedIndex = 0 Then
            RaiseEvent AfterSelectionChange(Me, New TreeClnItemEventArgs(Nothing))
        Else
            Dim Item As ITreeClnItem = CType(TextBox1.Tag, ITreeClnItem)
            RaiseEvent AfterSelectionChange(Me, New TreeClnItemEventArgs(Item))
        End If

        ' A new selection starts clean; the flag is cleared without raising Changed.
        mIsChanged = False
    End Sub

#End Region '/ListBox1_SelectedIndexChanged

#Region "ControlKeyDown"

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Enter saves; ItemSelected follows only when the save button is disabled afterwards.
        ' Plain Up moves focus to the parent editor; plain Down moves to the child editor only
        ' when both the text box and the tree hold something; Ctrl+Down enters the list when
        ' expanded and it has more than the new-entry row; Insert selects the new-entry row.
        If e.Modifiers = Nothing AndAlso e.KeyCode = Keys.Enter Then
            If Save() AndAlso Not ButtonSave.Enabled Then
                RaiseEvent ItemSelected(Me, New TreeClnEventArgs(Me.Parent))
            End If
        ElseIf e.Modifiers = Nothing AndAlso e.KeyCode = Keys.Up Then
            If Not Parent.ParentEditor Is Nothing Then
                Parent.ParentEditor.Focus()
            End If
        ElseIf e.KeyCode = Keys.Down Then
            If Not Parent.ChildEditor Is Nothing AndAlso e.Modifiers = Nothing Then
                If Not TextBox1.IsEmpty AndAlso Not TreeCln Is Nothing AndAlso Not TreeCln.IsEmpty Then
                    Parent.ChildEditor.Focus()
                End If
            ElseIf e.Modifiers = Keys.Control AndAlso IsExpanded AndAlso ListBox1.Count > 1 Then
                ListBox1.Focus()
            End If
        ElseIf e.Modifiers = Nothing AndAlso e.KeyCode = Keys.Insert Then
            ListBox1.SelectedIndex = 0
        End If
    End Sub

#End Region '/ControlKeyDown

#End Region '/Handles

#Region " Control Events"


    'UserControl events
    Private Sub ValuePanel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        ' Enter and Leave are also handled by the undo handlers further down, so one focus change
        ' both raises these events and records undo state.
        RaiseEvent GotFocus(Me, New EventArgs)
    End Sub

    Private Sub ValuePanel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        RaiseEvent LostFocus(Me, New EventArgs)
    End Sub

    Private Sub ValuePanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If IsExpanded Then
            ' 22 pixels are kept for the text box row. Example: panel height 150 gives 128; a 140
            ' px list is set to 128 and the loop stops, since 128 is not above 127 + 1. The loop
            ' shrinks further, one pixel at a time, only while the list keeps a larger height than
            ' requested, and stops once Hgt reaches 0.
            Dim Hgt As Int32 = Me.Height - 22
            Do While ListBox1.Size.Height > Hgt + 1 And Hgt > 0
                ListBox1.MinimumSize = New Size(0, Hgt)
                ListBox1.Height = Hgt
                Hgt -= 1
            Loop
        End If
        ListBox1.Refresh()
    End Sub

    Private Sub ListBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Resize
        ' Any list size change repositions the reorder buttons to match the new list bounds.
        SetHeightToListBoxHeight()
        MoveReorderButtons()
    End Sub

    Friend Sub SetHeightToListBoxHeight()
    End Sub

    Private Sub MoveReorderButtons()
        ' Top alignment keeps the designed positions; the buttons are placed only when expanded
        ' and reordering is shown.
        If Not MoveButtonsAlignment = VerticalAlignment.Top AndAlso IsExpanded AndAlso ButtonUp.Visible Then
            Dim ButtonMiddle As Int32
            If MoveButtonsAlignment = VerticalAlignment.Center Then
                ' Centre: the midpoint of the list area below its top 20 pixels. Example: Top 24,
                ' Bottom 164 gives 44 + 60 = 104, so Up goes to 83 and Down to 105. Otherwise Down
                ' sits flush with the list bottom and Up 22 pixels above it.
                ButtonMiddle = CType(ListBox1.Top + 20 + (ListBox1.Bottom - (ListBox1.Top + 20)) / 2, Int32)
                ButtonUp.Top = ButtonMiddle - 21
                ButtonDown.Top = ButtonMiddle + 1
            Else
                Dim Bottom As Int32 = ListBox1.Bounds.Bottom - ButtonDown.Height
                ButtonUp.Top = Bottom - 22
                ButtonDown.Top = Bottom
            End If
        End If
    End Sub

    Public Event Collapsed(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditorValuePanel.Collapsed
    Public Event Collapsing(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditorValuePanel.Collapsing
    Public Event Expanded(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditorValuePanel.Expanded
    Public Event Expanding(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditorValuePanel.Expanding

#End Region '/Control Events


#End Region

#Region " Methods"


#Region " Collapse, Expand"

    Private OnCollapse As Boolean

    ''' <summary>
    ''' Starts at 0; the CollapsedHeight getter raises it to the text box bottom on first read.
    ''' </summary>
    Private mCollapsedHeight As Int32

    ''' <summary>
    ''' Set after the first completed Expand; until then Expand runs even though mIsExpanded is
    ''' already True.
    ''' </summary>
    Private FirstDone As Boolean
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        ' Gaining focus highlights the text box and asks the owning editor to expand.
        TextBox1.BackColor = FocusBackColor
        If Not Parent Is Nothing Then Parent.Expand()
        ListBox1.Refresh()
    End Sub

    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        TextBox1.BackColor = SystemColors.Window
    End Sub

#Region " Collapse"
    ''' <summary>
    ''' Collapses the ValuePanel.
    ''' </summary>
    Public Function Collapse() As Boolean Implements ITreeClnEditorValuePanel.Collapse
        ' Only an expanded panel with an attached editors container collapses, and Collapsing
        ' listeners may cancel.
        If IsExpanded AndAlso Not ParentsEditor Is Nothing Then
            Dim e As New TreeClnCancelEventArgs(Parent)
            RaiseEvent Collapsing(Me, e)
            If Not e.Cancel Then
                mIsExpanded = False
                Me.SuspendLayout()

                ' The list's minimum height is dropped and the panel minimum lowered to 22 first,
                ' otherwise those minimums would block the shrink to CollapsedHeight.
                ListBox1.MinimumSize = New Size(0, 0)

                Me.MinimumSize = New Size(MinWidth, 22)
                VisibleControls(False)
                Me.Height = CollapsedHeight
                ' The text box is stretched to the panel width minus a 2 pixel margin; DoLayout
                ' then removes the 3D border because the panel is no longer expanded.
                TextBox1.Width = Me.Width - TextBox1.Left - 2
                DoLayout()

                RaiseEvent Collapsed(Me, e)
                Me.ResumeLayout(False)
            End If
        End If
    End Function

#End Region '/Collapse

#Region " Expand"

    ''' <summary>
    ''' Expands the ValuePanel.
    ''' </summary>
    Public Shadows Function Expand() As Boolean Implements ITreeClnEditorValuePanel.Expand
        ' Skipped only when already expanded after a first expansion; with a null ParentsEditor
        ' nothing happens.
        If Not (IsExpanded And FirstDone) AndAlso Not ParentsEditor Is Nothing Then
            Me.SuspendLayout()
            Dim e As New TreeClnCancelEventArgs(Parent)
            RaiseEvent Expanding(Me, e)
            If Not e.Cancel Then
                mIsExpanded = True

                ' Minimum height is 0 while resizing so ExpandedHeight applies freely. The list's
                ' minimum is the client height minus 26 (24 for the text row, 2 margin).
                Me.MinimumSize = New Size(MinWidth, 0)
                VisibleControls(True)
                Me.Height = ExpandedHeight
                ListBox1.MinimumSize = New Size(0, ClientSize.Height - 24 - 2)

                ListBox1.Refresh()
                ' Pending messages are processed so the list has painted and laid out at its new
                ' size before the 100 px minimum is restored and the text box width copied from
                ' it.
                System.Windows.Forms.Application.DoEvents()

                Me.MinimumSize = New Size(MinWidth, MinHeight)
                TextBox1.Width = ListBox1.Width
                FirstDone = True

                DoLayout()
                RaiseEvent Expanded(Me, e)
            End If

            Me.ResumeLayout(False)
        End If
    End Function

#End Region '/Expand

#Region " VisibleControls"

    ''' <summary>
    ''' Toggles the list and the seven edit buttons together.
    ''' </summary>
    Private Sub VisibleControls(ByVal IsVisible As Boolean)
        ListBox1.Visible = IsVisible
        ButtonNew.Visible = IsVisible
        ButtonCopy.Visible = IsVisible
        ButtonPaste.Visible = IsVisible
        ButtonDelete.Visible = IsVisible
        ButtonSave.Visible = IsVisible
        ButtonDown.Visible = IsVisible
        ButtonUp.Visible = IsVisible
    End Sub

#End Region '/VisibleControls

#End Region

#Region " DoLayout"

    Private Sub DoLayout()
        ' Without an editors container nothing is laid out. The 3D border appears only when that
        ' container defines a focus colour and the panel is expanded.
        If Not ParentsEditor Is Nothing Then
            ButtonUp.Visible = ParentsEditor.CanReorder
            ButtonDown.Visible = ParentsEditor.CanReorder

            If Not ParentsEditor.FocusBackColor.IsEmpty Then
                If IsExpanded Then
                    BorderStyle = Windows.Forms.BorderStyle.Fixed3D
                Else
                    BorderStyle = Windows.Forms.BorderStyle.None
                End If
            End If
            MoveReorderButtons()
        End If
    End Sub

#End Region '/DoLayout

#End Region '/Methods

#Region "Properties"

#Region " Height values"

    Private ReadOnly Property MinWidth() As Integer
        Get
            ' Room for three copy-button widths; both Collapse and Expand apply it as the minimum
            ' width.
            Return ButtonCopy.Width * 3
        End Get
    End Property

    Private ReadOnly Property MinHeight() As Integer
        Get
            ' Floor for ExpandedHeight and minimum height of the expanded panel.
            Return 100
        End Get
    End Property

#Region " CollapsedHeight"

    ''' <summary>
    ''' Gets or sets the height of the Collapsed ValuePanel
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CollapsedHeight() As Int32
        Get
            ' Floor is the text box bottom plus 2 px, e.g. Top 2 and Height 20 give 24; a smaller
            ' stored value is raised permanently.
            Dim MinHeight As Integer = TextBox1.Top + TextBox1.Height + 2
            If mCollapsedHeight < MinHeight Then
                mCollapsedHeight = MinHeight
            End If
            Return mCollapsedHeight
        End Get
        Set(ByVal Value As Int32)
            mCollapsedHeight = Value
        End Set
    End Property

#End Region '/CollapsedHeight

#Region " ExpandedHeight"

    ''' <summary>
    ''' Default expanded height; the getter raises anything below MinHeight to 100.
    ''' </summary>
    Private mExpandedHeight As Int32 = 168

    ''' <summary>
    ''' Gets or sets the height of the Expanded ValuePanel
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ExpandedHeight() As Int32 Implements ITreeClnEditorValuePanel.ExpandedHeight
        Get
            If mExpandedHeight < MinHeight Then
                mExpandedHeight = MinHeight
            End If
            Return mExpandedHeight
        End Get
        Set(ByVal Value As Int32)
            ' Clamped to MaximumSize and MinimumSize only where those are non-zero, since WinForms
            ' treats 0 as no limit; e.g. a maximum of 150 turns 200 into 150.
            If Value > Me.MaximumSize.Height AndAlso Me.MaximumSize.Height > 0 Then
                Value = Me.MaximumSize.Height
            ElseIf Value < Me.MinimumSize.Height Then
                If Me.MinimumSize.Height > 0 Then
                    Value = Me.MinimumSize.Height
                End If
            End If
            mExpandedHeight = Value
            ' When expanded the height is applied, then recomputed from the list bottom plus 2,
            ' because the Resize handler may have shrunk the list, and clamped again before a
            ' second adjustment.
            If IsExpanded Then
                Me.Height = Value
                Value = ListBox1.Top + ListBox1.Height + 2
                If Value > Me.MaximumSize.Height AndAlso Me.MaximumSize.Height > 0 Then
                    Value = Me.MaximumSize.Height
                ElseIf Value < Me.MinimumSize.Height Then
                    If Me.MinimumSize.Height > 0 Then
                        Value = Me.MinimumSize.Height
                    End If
                End If
                If Me.Height <> Value Then
                    Me.Height = Value
                End If
            End If
        End Set
    End Property

#End Region '/ExpandedHeight

#Region " ParentsEditor"

    Public ReadOnly Property ParentsEditor() As ITreeClnsEditor
        Get
            ' Two levels up: the owning editor's own parent, or Nothing before Fill attaches an
            ' editor.
            If Parent Is Nothing Then Return Nothing Else Return Parent.Parent
        End Get
    End Property

#End Region '/ParentsEditor

#End Region '/Height values

#End Region '/Properties


#Region " Changed"

    Public Event Changed(ByVal sender As Object, ByVal e As TreeClnEventArgs) Implements ITreeClnEditorValuePanel.Changed

#End Region '/Changed

#Region " Saved"

    ''' <summary>
    ''' Raised when the Item has been saved.
    ''' </summary>
    Public Event Saved(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditorValuePanel.Saved

#End Region '/Saved

#Region " Context Menu"

    Private Sub ContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenu.Opening
        ' Every opening either builds the menu or resyncs each item with its button.
        InitMenu()
    End Sub

    Private Sub InitMenu()
        ' First call builds items tagged with their buttons; later calls copy Enabled and Visible
        ' from those buttons, skipping separators, which carry no tag.
        If ContextMenu.Items.Count = 0 Then
            AddMenuItem(ButtonNew, "Neuer Eintrag")
            AddMenuItem(ButtonSave)
            AddSeparator()
            AddMenuItem(ButtonDelete, "Löschen")
            AddSeparator()
            AddMenuItem(ButtonCopy)
            AddMenuItem(ButtonPaste)
            AddSeparator()
            AddMenuItem(ButtonUp, "Nach oben")
            AddMenuItem(ButtonDown, "Nach unten")
            RaiseEvent AfterMenuStripInitialized(Me, New cc.NorlaRix.Control.Menu.ContextMenuEventArgs(Me.ContextMenuStrip))
        Else
            For Each it As ToolStripItem In ContextMenu.Items
                If Not TypeOf (it) Is ToolStripSeparator Then
                    Dim B As cc.NorlaRix.Control.Standard.Button = DirectCast(it.Tag, cc.NorlaRix.Control.Standard.Button)
                    it.Enabled = B.Enabled
                    it.Visible = B.Visible
                End If
            Next
        End If

    End Sub

    Private Sub AddSeparator()
        Dim Separator As New ToolStripSeparator
        ContextMenu.Items.Add(Separator)
    End Sub

    Private Sub AddMenuItem(ByVal Button As System.Windows.Forms.Button)
        AddMenuItem(Button, Button.Text)
    End Sub

    Private Sub AddMenuItem(ByVal Button As System.Windows.Forms.Button, ByVal Text As String)
        ' The Tag link is what ItemClicked and later resyncs use to find the button.
        Dim Item As ToolStripItem = ContextMenu.Items.Add(Text, Button.Image)
        Item.Enabled = Button.Enabled
        Item.Tag = Button
    End Sub

    Private Sub ContextMenu_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenu.ItemClicked
        ' Clicking a menu item runs the button's own click, so menu and button share one handler.
        DirectCast(e.ClickedItem.Tag, cc.NorlaRix.Control.Standard.Button).DoClick()
    End Sub

#End Region


#Region "UnDo"

#Region "UnDoInfo"

    ''' <summary>
    ''' Undo snapshot holding only the expanded state; IsChanged compares two snapshots through late
    ''' binding on Object, which Option Strict Off allows.
    ''' </summary>
    Private Class UnDoInfo
        Implements cc.NorlaRix.Control.UnDo.IUnDoComparer

        Public IsExpanded As Boolean

        Public Function IsChanged(ByVal A As Object, ByVal B As Object) As Boolean Implements cc.NorlaRix.Control.UnDo.IUnDoComparer.IsChanged
            Return A.IsExpanded <> B.IsExpanded
        End Function

    End Class

#End Region '/UnDoInfo

    Private mUnDoText As String
    Private HasUnDo As Boolean

#Region " UnDoText"

    Public Property UnDoText() As String Implements ITreeClnEditorValuePanel.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(ByVal Value As String)
            mUnDoText = Value
        End Set
    End Property

#End Region '/UnDoText

#Region " UnDoMaster"

    Private mUnDoMaster As cc.NorlaRix.Control.UnDo.UnDoMaster

    Public Property UnDoMaster() As cc.NorlaRix.Control.UnDo.UnDoMaster Implements ITreeClnEditorValuePanel.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(ByVal Value As cc.NorlaRix.Control.UnDo.UnDoMaster)
            ' ParentEditor must already be set by Fill, since its captions are read here. The same
            ' master is shared with the text box and list, and HasUnDo gates recording in
            ' UpDateUndo.
            mUnDoMaster = Value
            UnDoText = ParentEditor.ItemCaption
            TextBox1.UnDoMaster = Value
            TextBox1.UnDoText = ParentEditor.ItemCaption & " " & cc.My.Texts.Text
            ListBox1.UnDoMaster = Value
            ListBox1.UnDoText = ParentEditor.ItemsCaption
            HasUnDo = Not Value Is Nothing
        End Set
    End Property

#End Region '/UnDoMaster

#Region " UnDoInfo"


    Private Sub ValuePanel_EnterUnDo(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        UpDateUndo(True)
    End Sub

    Private Sub ValuePanel_LeaveUnDo(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        UpDateUndo(False)
    End Sub

    ''' <summary>
    ''' Entering records the state before, leaving the state after; the same snapshot is passed in
    ''' both value positions, with localized action text.
    ''' </summary>
    Private Sub UpDateUndo(ByVal IsGot As Boolean)
        If HasUnDo Then
            Dim Info As New UnDoInfo
            Info.IsExpanded = IsExpanded
            Dim ActionText As String = cc.To.Language("Bereich auf/zu", "apri/chiudi sezione", "open/close section")
            If IsGot Then
                UnDoMaster.SetBefore(Me, Info, Info, ActionText)
            Else
                UnDoMaster.SetAfter(Me, Info, Info, ActionText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the recorded expansion only when it differs; Expand and Collapse still raise their
    ''' cancelable events, so a listener can block the undo.
    ''' </summary>
    Public Sub UnDo(ByVal Item As cc.NorlaRix.Control.UnDo.IUnDoInfo) Implements ITreeClnEditorValuePanel.UnDo
        Dim ui As UnDoInfo = DirectCast(Item.Value, UnDoInfo)
        If IsExpanded <> ui.IsExpanded Then
            If ui.IsExpanded Then
                Expand()
            Else
                Collapse()
            End If
        End If

    End Sub

#End Region '/UnDoInfo

#End Region

End Class
End Namespace
