' Extends the Windows Forms list view with edit actions, column sorting, owner drawing of coloured
' sub-items and headers, and a saved layout. Selection changes and control creation run SetStates,
' which keeps the ItemsEditorStates flags matched to the selection and raises EditorStateChanged.
' Keys and double-clicks go through DoEditAction, which checks those flags before raising
' EditAction. Header clicks and every Sort overload end in Sort(ListSortEventArgs), which records
' the column, direction and data type; GetLayout writes these into a Bag and SetLayout reads them
' back and sorts again. Layout is saved through the host's LayoutMaster or the fallback one, and
' only after a layout name has been assigned; the nested ViewListButtons class links outside
' buttons or menu items to the View property.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports cc.NorlaRix.Control.Bar
Imports System.Drawing
Imports cc.NorlaRix.Data

Namespace Standard

    Public Class ListView
        Implements ILayoutControl

#Region "DrawList"

        ''' <summary>
        ''' Refreshes the edit flags when the control is enabled or disabled, so listeners get
        ''' EditorStateChanged if the flags differ.
        ''' </summary>
        Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
            MyBase.OnEnabledChanged(e)
            SetStates()
        End Sub

        ''' <summary>
        ''' A double-click asks for Edit. DoEditAction drops the request when there is no selection,
        ''' because CanEdit follows the selection.
        ''' </summary>
        Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
            MyBase.OnDoubleClick(e)
            DoEditAction(EditItemsActions.Edit)
        End Sub

        ''' <summary>
        ''' Insert, Delete, Ctrl+C and Ctrl+V map to edit actions. Modifiers must equal Keys.Control
        ''' exactly, so Ctrl+Shift+C does nothing. Paste has no flag check in DoEditAction, so
        ''' Ctrl+V always raises EditAction.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyDown(e)

            Select Case e.KeyCode
                Case Keys.Insert : DoEditAction(EditItemsActions.Add)
                Case Keys.Delete : DoEditAction(EditItemsActions.Delete)
                Case Keys.C : If e.Modifiers = Keys.Control Then DoEditAction(EditItemsActions.Copy)
                Case Keys.V : If e.Modifiers = Keys.Control Then DoEditAction(EditItemsActions.Paste)
            End Select

        End Sub

        ''' <summary>
        ''' Enter is caught at the preview stage, before normal key handling, and starts an Edit.
        ''' </summary>
        Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
            MyBase.OnPreviewKeyDown(e)

            Select Case e.KeyCode
                Case Keys.Enter : DoEditAction(EditItemsActions.Edit)
            End Select

        End Sub

        ''' <summary>
        ''' SetStates runs before the base call, so SelectedIndexChanged handlers already see the
        ''' updated States. SelectedItemChanged then reports the first selected item, or an args
        ''' object with HasSelection False when nothing is selected.
        ''' </summary>
        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)

            SetStates()

            MyBase.OnSelectedIndexChanged(e)

            RaiseEvent SelectedItemChanged(Me, New ListViewItemEventArgs(FirstSelectedItem))

        End Sub

        Public Event SelectedItemChanged(ByVal sender As Object, ByVal e As ListViewItemEventArgs)

        ''' <summary>
        ''' The layout store of the host (e.g. the scheduler's); Nothing uses the application's.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property LayoutMaster() As Global.cc.NorlaRix.Control.LayoutMaster

        ''' <summary>
        ''' Edit flags, changed only by SetStates and returned as-is by the States property.
        ''' </summary>
        Private mStates As ItemsEditorStates
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property States() As ItemsEditorStates
            Get
                Return mStates
            End Get
        End Property

        ''' <summary>
        ''' Brings each flag to its target and remembers whether any of them changed, so
        ''' EditorStateChanged fires only on a real change. Example: when the first item is selected
        ''' in an empty selection, CanEdit, CanDelete and CanCopy all go from False to True, and one
        ''' event is raised. Clicking another item keeps the selection non-empty, so no event is
        ''' raised. CanAdd is turned on at the first call and then stays on.
        ''' </summary>
        Private Sub SetStates()
            Dim SelectionState As Boolean = HasSelection
            Dim Changed As Boolean

            ' Add action is always enabled
            If Not mStates.CanAdd Then
                Changed = True
                mStates.CanAdd = True
            End If

            ' Edit action states persistent to selection
            If Not mStates.CanEdit = SelectionState Then
                Changed = True
                mStates.CanEdit = SelectionState
            End If

            ' Remove action states persistent to selection
            If Not mStates.CanDelete = SelectionState Then
                Changed = True
                mStates.CanDelete = SelectionState
            End If

            If Not mStates.CanCopy = SelectionState Then
                Changed = True
                mStates.CanCopy = SelectionState
            End If

            ' The args carry the first selected item, which is Nothing when there is no selection,
            ' together with the States object.
            If Changed Then RaiseEvent EditorStateChanged(Me, New ListViewItemsEditorStateChangeEventArgs(FirstSelectedItem, States))

        End Sub

        ''' <summary>
        ''' Gates each action on its flag and raises EditAction only when the flag allows it. Paste
        ''' has no Case, so it is never blocked. The event item is the first selected item, or
        ''' Nothing, which is the normal case for Add with an empty selection.
        ''' </summary>
        Public Sub DoEditAction(ByVal Action As EditItemsActions)

            Dim e As ListViewItemsEditorActionEventArgs

            Select Case Action

                Case EditItemsActions.Add : If Not States.CanAdd Then Exit Sub
                Case EditItemsActions.Edit : If Not States.CanEdit Then Exit Sub
                Case EditItemsActions.Delete : If Not States.CanDelete Then Exit Sub
                Case EditItemsActions.Copy : If Not States.CanCopy Then Exit Sub

            End Select

            If HasSelection Then
                e = New ListViewItemsEditorActionEventArgs(FirstSelectedItem, Action)
            Else
                e = New ListViewItemsEditorActionEventArgs(Nothing, Action)
            End If

            RaiseEvent EditAction(Me, e)

        End Sub

#End Region

#Region "States"

        ''' <summary>
        ''' Linear scan comparing each item's Tag by reference (Is), so an equal but distinct object
        ''' does not match.
        ''' </summary>
        Public Function Contains(ByVal [Class] As Object) As Boolean
            For Each Item As ListViewItem In Items
                If Item.Tag Is [Class] Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the first item whose Tag is the same object as the argument, or Nothing when
        ''' none matches. Remove and callers depend on that Nothing.
        ''' </summary>
        Public Function GetItemOf(ByVal [Class] As Object) As ListViewItem
            For Each Item As ListViewItem In Items
                If Item.Tag Is [Class] Then Return Item
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Does nothing when no item carries the object.
        ''' </summary>
        Public Sub Remove(ByVal [Class] As Object)
            Dim Item As ListViewItem = GetItemOf([Class])
            If Item IsNot Nothing Then Items.Remove(Item)
        End Sub

#End Region

#Region "Events"

#Region "EditAction"

        Public Event EditAction(ByVal sender As Object, ByVal e As ListViewItemsEditorActionEventArgs)

        Public Event EditorStateChanged(ByVal sender As Object, ByVal e As ListViewItemsEditorStateChangeEventArgs)

#End Region

#Region "States"

        ''' <summary>
        ''' HasSelection and Tag are set only when an item is passed in, so a Nothing item gives
        ''' HasSelection False and Tag Nothing. Tag is copied when the args are built and does not
        ''' follow later changes to the item.
        ''' </summary>
        Public Class ListViewItemEventArgs
            Public ReadOnly Item As System.Windows.Forms.ListViewItem
            Public ReadOnly HasSelection As Boolean
            Public ReadOnly Tag As Object

            Public Sub New(ByVal Item As System.Windows.Forms.ListViewItem)
                Me.Item = Item
                If Item IsNot Nothing Then
                    Tag = Item.Tag
                    HasSelection = True
                End If
            End Sub
        End Class

        Public Class ListViewItemsEditorStateChangeEventArgs
            Inherits ItemsEditorStateChangeEventArgs

            Private mItem As System.Windows.Forms.ListViewItem

            Public Sub New(ByVal Item As System.Windows.Forms.ListViewItem, ByVal States As ItemsEditorStates)
                MyBase.New(States)
                mItem = Item
            End Sub

            Public ReadOnly Property Item() As ListViewItem
                Get
                    Return mItem
                End Get
            End Property

            ''' <summary>
            ''' Reads the item's Tag when asked, and returns Nothing when there is no item.
            ''' </summary>
            Public ReadOnly Property [Tag]() As Object
                Get
                    If mItem Is Nothing Then Return Nothing Else Return mItem.Tag
                End Get
            End Property

        End Class

        Public Class ListViewItemsEditorActionEventArgs
            Inherits ItemsEditorActionEventArgs

            Private mItem As System.Windows.Forms.ListViewItem

            Public Sub New(ByVal Item As System.Windows.Forms.ListViewItem, ByVal Action As EditItemsActions)
                MyBase.New(Action)
                mItem = Item
            End Sub

            Public ReadOnly Property Item() As ListViewItem
                Get
                    Return mItem
                End Get
            End Property

            ''' <summary>
            ''' Same rule as the state-change args: Nothing when there is no item, otherwise the
            ''' item's current Tag.
            ''' </summary>
            Public ReadOnly Property [Tag]() As Object
                Get
                    If mItem Is Nothing Then Return Nothing Else Return mItem.Tag
                End Get
            End Property

        End Class

#End Region

#Region "Sort"

        ''' <summary>
        ''' Last direction used per column, keyed by column Name rather than index, so columns with
        ''' the same or an empty Name share one entry. It is created on first use by SortedColumns.
        ''' </summary>
        Private mSortedColumns As Dictionary(Of String, Boolean)

        Private Function SortedColumns() As Dictionary(Of String, Boolean)
            If mSortedColumns Is Nothing Then
                mSortedColumns = New Dictionary(Of String, Boolean)
            End If
            Return mSortedColumns
        End Function

        ''' <summary>
        ''' -1 means no sort has been recorded. In that case Sort() falls back to the base list view
        ''' sort.
        ''' </summary>
        Private mSortedColumn As Integer = -1
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property SortedColumn As Integer
            Get
                Return mSortedColumn
            End Get
        End Property

        Private mSortedAscending As Boolean
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property SortedAscending As Boolean
            Get
                Return mSortedAscending
            End Get
        End Property

        Private mSortedDataType As ColumnDataTypes
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property SortedDataType As ColumnDataTypes
            Get
                Return mSortedDataType
            End Get
        End Property

        ''' <summary>
        ''' Clicking a header flips the direction recorded for that column the last time it was
        ''' sorted. A column that has never been sorted keeps the starting direction of
        ''' ListSortingEventArgs. The new sort state is then saved, which writes to storage only
        ''' when a layout name has been set.
        ''' </summary>
        Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
            MyBase.OnColumnClick(e)

            Dim Args As New ListSortingEventArgs(e.Column)

            Dim ColumnName = Me.Columns(e.Column).Name
            If SortedColumns.ContainsKey(ColumnName) Then Args.IsAscending = Not SortedColumns()(ColumnName)

            Sort(Args)

            SaveLayout()
        End Sub

        Public Event BeforeSort(ByVal sender As Object, ByVal e As ListSortingEventArgs)
        Public Event AfterSort(ByVal sender As Object, ByVal e As ListSortEventArgs)

        ''' <summary>
        ''' Sorts again with the recorded column, direction and data type, but only while headers
        ''' are clickable and a column has been recorded. This is how SetLayout brings back a saved
        ''' sort.
        ''' </summary>
        Public Sub Sort()
            If HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Clickable AndAlso SortedColumn <> -1 Then
                Dim Args As New ListSortEventArgs(SortedColumn)
                Args.IsAscending = SortedAscending
                Args.DataType = CInt(SortedDataType)
                Sort(Args)
            Else
                MyBase.Sort()
            End If
        End Sub

        ''' <summary>
        ''' Shorthand for a text sort in ascending order.
        ''' </summary>
        Public Sub Sort(ByVal ColumnIndex As Integer)
            Sort(ColumnIndex, ColumnDataTypes.Text, True)
        End Sub

        Public Sub Sort(ByVal ColumnIndex As Integer, ByVal DataType As ColumnDataTypes)
            Sort(ColumnIndex, DataType, True)
        End Sub

        Public Sub Sort(ByVal ColumnIndex As Integer, ByVal DataType As ColumnDataTypes, ByVal Ascending As Boolean)
            Dim Args As New ListSortEventArgs(ColumnIndex)
            Args.DataType = DataType
            Args.IsAscending = Ascending
            Sort(Args)
        End Sub

        ''' <summary>
        ''' BeforeSort handlers may cancel, or change the direction and data type, so the code uses
        ''' BeforeArgs from here on, while the column always comes from Args. Only Text and DateTime
        ''' reorder the items. Any other data type leaves the order unchanged but is still recorded
        ''' as the sorted state, and AfterSort still fires. A cancelled sort records nothing.
        ''' </summary>
        Public Sub Sort(ByVal Args As ListSortEventArgs)

            Dim BeforeArgs As New ListSortingEventArgs(Args.ColumnIndex)
            BeforeArgs.IsAscending = Args.IsAscending
            BeforeArgs.DataType = Args.DataType
            RaiseEvent BeforeSort(Me, BeforeArgs)

            If BeforeArgs.Cancel Then Exit Sub
            Select Case BeforeArgs.DataType
                Case ColumnDataTypes.Text : SortString(Args.ColumnIndex, BeforeArgs.IsAscending)
                Case ColumnDataTypes.DateTime : SortDate(Args.ColumnIndex, BeforeArgs.IsAscending)
            End Select

            ' Records the direction under the column name, so the next header click on this column
            ' reverses it.
            Dim ColumnName = Me.Columns(Args.ColumnIndex).Name
            If SortedColumns.ContainsKey(ColumnName) Then
                SortedColumns()(ColumnName) = BeforeArgs.IsAscending
            Else
                SortedColumns.Add(ColumnName, BeforeArgs.IsAscending)
            End If

            mSortedColumn = Args.ColumnIndex
            mSortedAscending = BeforeArgs.IsAscending
            mSortedDataType = BeforeArgs.DataType
            RaiseEvent AfterSort(Me, Args)

        End Sub

        ''' <summary>
        ''' Builds two parallel arrays: the cell texts as keys and the original row positions.
        ''' Array.Sort(keys, items) moves the positions along with their keys. Example: texts
        ''' "b","a","c" give positions 1,0,2. With no items, LastInd is -1 and both arrays are
        ''' empty.
        ''' </summary>
        Private Sub SortString(ByRef ColumnIndex As Integer, ByVal Ascending As Boolean)
            Dim LastInd As Integer = Items.Count - 1
            Dim Compare(LastInd) As String
            Dim Inds(LastInd) As Object

            For I As Integer = 0 To LastInd
                Compare(I) = Items(I).SubItems(ColumnIndex).Text
                Inds(I) = I
            Next I

            Array.Sort(Compare, Inds)

            'freigeben
            Compare = Nothing

            SortItems(Inds, LastInd, Ascending)
        End Sub

        ''' <summary>
        ''' Cells that IsDate rejects keep the Date default (year 1, January 1), so they come first
        ''' in ascending order. DateValue drops the time, so rows on the same day compare as equal.
        ''' </summary>
        Private Sub SortDate(ByRef ColumnIndex As Integer, ByVal Ascending As Boolean)
            Dim LastInd As Integer = Items.Count - 1
            Dim Compare(LastInd) As Date
            Dim Inds(LastInd) As Object
            Dim S As String

            For I As Integer = 0 To LastInd
                S = Items(I).SubItems(ColumnIndex).Text
                If IsDate(S) Then Compare(I) = DateValue(S)
                Inds(I) = I
            Next I

            Array.Sort(Compare, Inds)

            'freigeben
            Compare = Nothing

            SortItems(Inds, LastInd, Ascending)
        End Sub

        ''' <summary>
        ''' Same pattern with Decimal keys. Text that IsNumeric rejects sorts as 0.
        ''' </summary>
        Private Sub SortNumber(ByRef ColumnIndex As Integer, ByVal Ascending As Boolean)
            Dim LastInd As Integer = Items.Count - 1
            Dim Compare(LastInd) As Decimal
            Dim Inds(LastInd) As Object
            Dim S As String

            For I As Integer = 0 To LastInd
                S = Items(I).SubItems(ColumnIndex).Text
                If IsNumeric(S) Then Compare(I) = CDec(S)
                Inds(I) = I
            Next I

            Array.Sort(Compare, Inds)

            'freigeben
            Compare = Nothing

            SortItems(Inds, LastInd, Ascending)
        End Sub

        ''' <summary>
        ''' Takes a copy of the items before Clear, because Inds holds positions in the old order.
        ''' Ascending adds items in key order. Descending inserts each one at the front, which
        ''' reverses that order: with positions 1,0,2 the result is 2,0,1.
        ''' </summary>
        Private Sub SortItems(ByVal Inds As Array, ByVal LastInd As Integer, ByVal Ascending As Boolean)
            Dim SaveItm(LastInd) As ListViewItem
            For I As Integer = 0 To LastInd
                SaveItm(I) = Items(I)
            Next I

            ' Layout is suspended while the list is rebuilt item by item, and resumed without
            ' forcing an immediate layout pass.
            Me.SuspendLayout()

            Items.Clear()

            For Each Ind As Integer In Inds
                If Ascending Then
                    Items.Add(SaveItm(Ind))
                Else
                    Items.Insert(0, SaveItm(Ind))
                End If
            Next

            Me.ResumeLayout(False)

        End Sub

#End Region

#End Region

#Region "Draw"

        ''' <summary>
        ''' When it is empty, the header draw below uses the default drawing.
        ''' </summary>
        Private ColumnsBackColor As Color


        ''' <summary>
        ''' Called only while OwnerDraw is on (see IsUserDrawn). Selected rows and non-Details views
        ''' use the default drawing. Unselected rows in Details view are left to OnDrawSubItem.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawListViewItemEventArgs)
            Try
                e.DrawDefault = e.Item.Selected OrElse (View <> View.Details)
                e.DrawBackground()
                e.DrawText()
            Catch ex As Exception

            End Try
            MyBase.OnDrawItem(e)
        End Sub


        ''' <summary>
        ''' Sub-items are painted by hand only when they are not selected and their BackColor
        ''' differs from the item's. The cell is filled with that colour, and the text is drawn 4
        ''' pixels in, centred vertically on one line, aligned like its column header.
        ''' </summary>
        Protected Overrides Sub OnDrawSubItem(ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs)
            If e.Item.Selected OrElse e.SubItem.BackColor.Equals(e.Item.BackColor) Then
                e.DrawDefault = True
                e.DrawBackground()
                e.DrawText()
            Else
                Try
                    e.DrawDefault = False
                    Dim Re As New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    e.Graphics.FillRectangle(New SolidBrush(e.SubItem.BackColor), Re)
                    Using sf As New StringFormat
                        Select Case e.Header.TextAlign
                            Case HorizontalAlignment.Left : sf.Alignment = StringAlignment.Near
                            Case HorizontalAlignment.Center : sf.Alignment = StringAlignment.Center
                            Case HorizontalAlignment.Right : sf.Alignment = StringAlignment.Far
                        End Select
                        sf.LineAlignment = StringAlignment.Center
                        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
                        Re = New Rectangle(e.Bounds.X + 4, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                        e.Graphics.DrawString(e.SubItem.Text, e.SubItem.Font, New SolidBrush(e.SubItem.ForeColor), Re, sf)
                    End Using

                Catch ex As Exception

                End Try
            End If
            MyBase.OnDrawSubItem(e)
        End Sub


        ''' <summary>
        ''' Custom header drawing applies only in Details view with ColumnsBackColor set. It fills
        ''' all but the bottom pixel, draws a light line down the left edge, and draws black text
        ''' inset 4 pixels with a width 10 pixels smaller. A Left-aligned header keeps
        ''' StringFormat's default Near alignment.
        ''' </summary>
        Protected Overrides Sub OnDrawColumnHeader(ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs)
            If View = View.Details AndAlso Not ColumnsBackColor.IsEmpty Then
                Try
                    e.DrawDefault = False
                    Dim Re As New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height - 1)
                    e.Graphics.FillRectangle(New SolidBrush(ColumnsBackColor), Re)
                    e.Graphics.DrawLine(New Pen(SystemColors.ControlLightLight), Re.Location, New Point(Re.X, Re.Bottom - 1))
                    Dim sf As New StringFormat
                    Select Case e.Header.TextAlign
                        Case HorizontalAlignment.Center : sf.Alignment = StringAlignment.Center
                        Case HorizontalAlignment.Right : sf.Alignment = StringAlignment.Far
                    End Select
                    sf.LineAlignment = StringAlignment.Center
                    sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
                    Re = New Rectangle(e.Bounds.X + 4, e.Bounds.Y, e.Bounds.Width - 10, e.Bounds.Height)
                    e.Graphics.DrawString(e.Header.Text, e.Font, Brushes.Black, Re, sf)
                Catch ex As Exception

                End Try
            Else
                e.DrawDefault = True
                e.DrawBackground()
                e.DrawText()
            End If
            MyBase.OnDrawColumnHeader(e)
        End Sub

#End Region

        ''' <summary>
        ''' Args for ViewChanging. A handler sets Cancel to keep the current view.
        ''' </summary>
        Public Class ViewChangingEventArgs
            Public Cancel As Boolean
            Private mOldView As System.Windows.Forms.View
            Private mNewView As System.Windows.Forms.View

            Public Sub New(ByVal OldView As System.Windows.Forms.View, ByVal NewView As System.Windows.Forms.View)
                mOldView = OldView
                mNewView = NewView
            End Sub

            Public ReadOnly Property OldView() As System.Windows.Forms.View
                Get
                    Return mOldView
                End Get
            End Property

            Public ReadOnly Property NewView() As System.Windows.Forms.View
                Get
                    Return mNewView
                End Get
            End Property
        End Class

#Region "Layout"

        ''' <summary>
        ''' Runs SetStates once the handle exists, so CanAdd is switched on and listeners get their
        ''' first EditorStateChanged.
        ''' </summary>
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()

            SetStates()

        End Sub

#Region "SetLayout"

        ''' <summary>
        ''' Clearing items raises no selection event of its own here, so the edit flags are
        ''' refreshed directly.
        ''' </summary>
        Public Sub ClearItems()
            Items.Clear()
            SetStates()
        End Sub

        ''' <summary>
        ''' Builds the layout Bag: "Width" and "DisplayInd" sub-bags keyed by column index as text,
        ''' "View" as the numeric enum value, and "Sort" only while headers are clickable. Example:
        ''' two columns 100 and 80 wide give Width {"0":100,"1":80}. A BeforeLayout cancel returns
        ''' the empty Bag without raising AfterLayout.
        ''' </summary>
        Public Function GetLayout() As Bag Implements ILayoutControl.GetLayout

            Dim RValue As New Bag

            Dim e As New LayoutBeforeEventArgs(RValue, True)
            RaiseEvent BeforeLayout(Me, e)
            If e.Cancel Then Return RValue

            'Hauptteil
            Dim HKey As New Bag
            Dim HDisplayInd As New Bag
            Dim Column As System.Windows.Forms.ColumnHeader
            For Each Column In Columns
                HKey.IntegerValue(CStr(Column.Index)) = Column.Width
                ' Display positions are filled in only when reordering is allowed, but the
                ' DisplayInd bag is stored either way, possibly empty.
                If AllowColumnReorder Then HDisplayInd.IntegerValue(CStr(Column.Index)) = Column.DisplayIndex
            Next
            RValue.BagValue("Width") = HKey
            RValue.BagValue("DisplayInd") = HDisplayInd

            'View
            RValue.TextValue("View") = CStr(CInt(View))

            'Sort
            If HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Clickable Then
                Dim HSort As New Bag
                HSort.IntegerValue("Column") = SortedColumn
                HSort.BooleanValue("Ascending") = SortedAscending
                HSort.TextValue("DataType") = SortedDataType.ToString
                RValue.BagValue("Sort") = HSort
            End If

            RaiseEvent AfterLayout(Me, e)

            Return RValue

        End Function

        ''' <summary>
        ''' Applies whatever bag is stored under the name, then assigning the name turns on the saving
        ''' of later changes under it; the restored widths would otherwise save the layout before its
        ''' sort is read back.
        ''' </summary>
        Public Sub SetLayout(ByVal LayoutName As String) Implements ILayoutControl.SetLayout

            ' The named overload looks up the stored Bag in the host LayoutMaster, or in the
            ' fallback one when the host gives Nothing.
            Me.IsEnableLayout = True
            SetLayout(If(LayoutMaster, cc.My.LayoutMaster).RegistrySettingBag(LayoutName))
            mLayoutName = LayoutName

        End Sub

        ''' <summary>
        ''' Applies a Bag made by GetLayout. Nothing or an empty Bag skips the restore, but
        ''' AfterLayout still fires. The view is applied first, and that runs the View setter with
        ''' its ViewChanging event and save.
        ''' </summary>
        Public Sub SetLayout(ByVal Value As Bag) Implements ILayoutControl.SetLayout

            Dim e As New LayoutBeforeEventArgs(Value, False)
            RaiseEvent BeforeLayout(Me, e)
            If e.Cancel Then Exit Sub

            If Not Value Is Nothing AndAlso Not Value.IsEmpty Then

                'View
                If Value.TextValue("View") > "" Then View = Value.IntegerValue("View")

                'Hauptteil
                Dim HKey As Bag = Value.BagValue("Width")
                ' Width and position entries are read as text and parsed with Val. Missing entries
                ' give "" and leave that column unchanged.
                Dim HDisplayInd As Bag = Value.BagValue("DisplayInd")
                Dim Column As System.Windows.Forms.ColumnHeader
                Dim S As String
                For Each Column In Columns
                    S = HKey.TextValue(CStr(Column.Index))
                    If S > "" Then Column.Width = CInt(Val(S))
                    If AllowColumnReorder Then
                        S = HDisplayInd.TextValue(CStr(Column.Index))
                        If S > "" Then Column.DisplayIndex = CInt(Val(S))
                    End If
                Next

                'Sort
                If HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Clickable Then
                    ' The recorded sort is restored without sorting. Sort() then applies it only
                    ' when there are items (a non-zero Count counts as True).
                    Dim HSort As Bag = Value.BagValue("Sort")
                    If Not HSort.IsEmpty Then
                        mSortedColumn = HSort.IntegerValue("Column")
                        mSortedAscending = HSort.BooleanValue("Ascending")
                        mSortedDataType = HSort.EnumFromValue(Of ColumnDataTypes)("DataType")
                        If Items.Count Then Sort()
                    End If
                End If

            End If

            RaiseEvent AfterLayout(Me, e)

        End Sub

        'Layout
        Private mLayoutName As String
        ''' <summary>
        ''' The getter falls back to the control Name plus "Layout". Saving checks the private
        ''' field, though, so an unset name still means nothing is saved.
        ''' </summary>
        <Category("Advanced"), Browsable(True)> _
        Public Property LayoutName() As String Implements ILayoutControl.LayoutName
            Get
                If mLayoutName = "" Then
                    Return Me.Name & "Layout"
                Else
                    Return mLayoutName
                End If
            End Get
            Set(ByVal value As String)
                mLayoutName = value
            End Set
        End Property

        ''' <summary>
        ''' Every width change saves the whole layout once a name has been assigned. This includes
        ''' widths changed by SetLayout while it restores.
        ''' </summary>
        Protected Overrides Sub OnColumnWidthChanged(ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
            MyBase.OnColumnWidthChanged(e)
            If mLayoutName <> "" Then SaveLayout()
        End Sub

        ''' <summary>
        ''' The event arrives before the header's DisplayIndex changes (it can still be cancelled).
        ''' The new index is therefore assigned first, so GetLayout records the moved position.
        ''' </summary>
        Protected Overrides Sub OnColumnReordered(ByVal e As System.Windows.Forms.ColumnReorderedEventArgs)
            MyBase.OnColumnReordered(e)
            If Not e.Cancel AndAlso AllowColumnReorder AndAlso mLayoutName <> "" Then
                e.Header.DisplayIndex = e.NewDisplayIndex
                SaveLayout()
            End If
        End Sub

        ''' <summary>
        ''' Writes nothing until a layout name has been set and the application name is non-empty.
        ''' The layout is stored under the LayoutName property in the host LayoutMaster, or in the
        ''' fallback one.
        ''' </summary>
        Public Sub SaveLayout() Implements ILayoutControl.SaveLayout
            If mLayoutName <> "" AndAlso Application.Name <> String.Empty Then
                Dim a As Global.cc.NorlaRix.Control.LayoutMaster = If(LayoutMaster, cc.My.LayoutMaster)
                a.RegistrySettingBag(LayoutName) = GetLayout()
            End If
        End Sub

        'Layout On-Off
        Private mIsEnableLayout As Boolean
        <Category("Advanced"), Browsable(True)> _
        Public Property IsEnableLayout() As Boolean Implements ILayoutControl.IsEnableLayout
            Get
                Return mIsEnableLayout
            End Get
            Set(ByVal value As Boolean)
                mIsEnableLayout = value
            End Set
        End Property

#End Region

#Region "ViewType"

        ''' <summary>
        ''' Hides the base View so every change goes through ViewChanging (skipped when the value is
        ''' unchanged), then refreshes the checked buttons and saves the layout. A cancelled change
        ''' keeps the old view and saves nothing.
        ''' </summary>
        <Category("Advanced"), Browsable(True)> _
        Public Shadows Property View() As System.Windows.Forms.View
            Get
                Return MyBase.View
            End Get
            Set(ByVal value As System.Windows.Forms.View)
                If MyBase.View <> value Then
                    Dim Args As New ViewChangingEventArgs(MyBase.View, value)
                    RaiseEvent ViewChanging(Me, Args)
                    If Not Args.Cancel Then
                        MyBase.View = value
                        If mViewButtons IsNot Nothing Then mViewButtons.EnableButtons()
                        SaveLayout()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Created on first read and linked to this list, so the View setter above can refresh it.
        ''' </summary>
        Private mViewButtons As ViewListButtons
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property ViewButtons() As ViewListButtons
            Get
                If mViewButtons Is Nothing Then mViewButtons = New ViewListButtons(Me)
                Return mViewButtons
            End Get
            Set(ByVal value As ViewListButtons)
                ' The buttons object is linked to this list first. Its View then reads this list's
                ' current view, and EnableButtons checks the matching button.
                value.mListView = Me
                mViewButtons = value
                Me.View = value.View
                value.EnableButtons()
            End Set
        End Property

        Public Event ViewChanging(ByVal sender As Object, ByVal e As ViewChangingEventArgs)

        ''' <summary>
        ''' Holds up to six objects: one that cycles through the views, and one for each fixed view.
        ''' Each can be a button, a menu item or a tool strip item. Their Click events change the
        ''' owning list's View, and their Checked state follows that View through late binding.
        ''' </summary>
        Public Class ViewListButtons

            Friend mListView As ListView
            Private mButtons As New List(Of Object)

            Private mButtonNextView As Object
            Private mButtonViewLarge As Object
            Private mButtonViewDetails As Object
            Private mButtonViewSmall As Object
            Private mButtonViewList As Object
            Private mButtonViewTile As Object

            ''' <summary>
            ''' While True, clicks on the cycling button are ignored, but the fixed-view buttons
            ''' still work.
            ''' </summary>
            Public IgnoreNextViewClick As Boolean

            Friend Sub New(ByVal ListView As ListView)
                mListView = ListView
            End Sub

            Public Property View() As System.Windows.Forms.View
                Get
                    Return ListView.View
                End Get
                Set(ByVal value As System.Windows.Forms.View)
                    ListView.View = value
                End Set
            End Property

            Public ReadOnly Property ListView() As ListView
                Get
                    Return mListView
                End Get
            End Property

            ''' <summary>
            ''' Unchecks every registered object, then checks the one for the current view. The
            ''' cycling button is never changed, because CheckButton skips it.
            ''' </summary>
            Friend Sub EnableButtons()
                For Each o As Object In Buttons
                    CheckButton(o, False)
                Next
                Select Case View
                    Case View.LargeIcon : CheckButton(ButtonViewLarge, True)
                    Case View.Details : CheckButton(ButtonViewDetails, True)
                    Case View.List : CheckButton(ButtonViewList, True)
                    Case View.SmallIcon : CheckButton(ButtonViewSmall, True)
                    Case View.Tile : CheckButton(ButtonViewTile, True)
                End Select
            End Sub

            ''' <summary>
            ''' Sets Checked by late binding. An object without a settable Checked member raises an
            ''' error, which the Catch absorbs, so it stays unchanged.
            ''' </summary>
            Private Sub CheckButton(ByVal Button As Object, ByVal Value As Boolean)
                If Button IsNot Nothing AndAlso Button IsNot ButtonNextView Then
                    Try
                        Button.Checked = Value
                    Catch ex As Exception

                    End Try
                End If
            End Sub

            ''' <summary>
            ''' Rebuilds the shared list on each read, in a fixed order and without Nothing entries.
            ''' A collection fetched earlier is a wrapper over that same list, so its contents
            ''' change on the next read.
            ''' </summary>
            Public ReadOnly Property Buttons() As ReadOnlyCollection(Of Object)
                Get
                    mButtons.Clear()
                    If ButtonNextView IsNot Nothing Then mButtons.Add(ButtonNextView)
                    If ButtonViewLarge IsNot Nothing Then mButtons.Add(ButtonViewLarge)
                    If ButtonViewDetails IsNot Nothing Then mButtons.Add(ButtonViewDetails)
                    If ButtonViewSmall IsNot Nothing Then mButtons.Add(ButtonViewSmall)
                    If ButtonViewList IsNot Nothing Then mButtons.Add(ButtonViewList)
                    If ButtonViewTile IsNot Nothing Then mButtons.Add(ButtonViewTile)
                    Return mButtons.AsReadOnly
                End Get
            End Property

            ''' <summary>
            ''' Setting Nothing unhooks the Click handler of the current object. Setting an object
            ''' hooks its Click through AddViewHandler. Every setter ends by refreshing the checked
            ''' state.
            ''' </summary>
            Public Property ButtonNextView() As Object
                Get
                    Return mButtonNextView
                End Get
                Set(ByVal Value As Object)
                    If Value Is Nothing AndAlso mButtonNextView IsNot Nothing Then RemoveViewHandler(mButtonNextView)
                    mButtonNextView = AddViewHandler(Value)
                End Set
            End Property

            Public Property ButtonViewLarge() As Object
                Get
                    Return mButtonViewLarge
                End Get
                Set(ByVal Value As Object)
                    If Value Is Nothing AndAlso mButtonViewLarge IsNot Nothing Then RemoveViewHandler(mButtonViewLarge)
                    mButtonViewLarge = AddViewHandler(Value)
                End Set
            End Property

            Public Property ButtonViewDetails() As Object
                Get
                    Return mButtonViewDetails
                End Get
                Set(ByVal Value As Object)
                    If Value Is Nothing AndAlso mButtonViewDetails IsNot Nothing Then RemoveViewHandler(mButtonViewDetails)
                    mButtonViewDetails = AddViewHandler(Value)
                End Set
            End Property

            Public Property ButtonViewSmall() As Object
                Get
                    Return mButtonViewSmall
                End Get
                Set(ByVal Value As Object)
                    If Value Is Nothing AndAlso mButtonViewSmall IsNot Nothing Then RemoveViewHandler(mButtonViewSmall)
                    mButtonViewSmall = AddViewHandler(Value)
                End Set
            End Property

            Public Property ButtonViewList() As Object
                Get
                    Return mButtonViewList
                End Get
                Set(ByVal Value As Object)
                    If Value Is Nothing AndAlso mButtonViewList IsNot Nothing Then RemoveViewHandler(mButtonViewList)
                    mButtonViewList = AddViewHandler(Value)
                End Set
            End Property

            Public Property ButtonViewTile() As Object
                Get
                    Return mButtonViewTile
                End Get
                Set(ByVal Value As Object)
                    If Value Is Nothing AndAlso mButtonViewTile IsNot Nothing Then RemoveViewHandler(mButtonViewTile)
                    mButtonViewTile = AddViewHandler(Value)
                End Set
            End Property

            ''' <summary>
            ''' Hooks Click for the first matching type in the If chain. Any other type, including
            ''' Nothing, is stored without a handler. Either way the checked states are refreshed
            ''' and the value is returned for storage.
            ''' </summary>
            Private Function AddViewHandler(ByVal Value As Object) As Object

                If TypeOf Value Is Button Then
                    AddHandler CType(Value, Button).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.MenuItem Then
                    AddHandler CType(Value, System.Windows.Forms.MenuItem).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.ToolStripItem Then
                    AddHandler CType(Value, System.Windows.Forms.ToolStripItem).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.ToolStripButton Then
                    AddHandler CType(Value, System.Windows.Forms.ToolStripButton).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.ToolStripMenuItem Then
                    AddHandler CType(Value, System.Windows.Forms.ToolStripMenuItem).Click, AddressOf ViewButtonsClick
                End If

                EnableButtons()

                Return Value

            End Function

            ''' <summary>
            ''' Mirrors AddViewHandler, removing the same handler for the same type chain before the
            ''' checked states are refreshed.
            ''' </summary>
            Private Function RemoveViewHandler(ByVal Value As Object) As Object

                If TypeOf Value Is Button Then
                    RemoveHandler CType(Value, Button).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.MenuItem Then
                    RemoveHandler CType(Value, System.Windows.Forms.MenuItem).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.ToolStripItem Then
                    RemoveHandler CType(Value, System.Windows.Forms.ToolStripItem).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.ToolStripButton Then
                    RemoveHandler CType(Value, System.Windows.Forms.ToolStripButton).Click, AddressOf ViewButtonsClick
                ElseIf TypeOf Value Is System.Windows.Forms.ToolStripMenuItem Then
                    RemoveHandler CType(Value, System.Windows.Forms.ToolStripMenuItem).Click, AddressOf ViewButtonsClick
                End If

                EnableButtons()

                Return Value

            End Function

            ''' <summary>
            ''' The cycling button steps through the View enum values (LargeIcon 0, Details 1,
            ''' SmallIcon 2, List 3, Tile 4) and wraps from Tile to LargeIcon until it reaches a
            ''' view that has a button. Example: in Details with only the LargeIcon and List buttons
            ''' set, it skips SmallIcon and stops at List. If fewer than two objects are registered,
            ''' the loop stops after one step.
            ''' </summary>
            Private Sub ViewButtonsClick(ByVal sender As Object, ByVal e As System.EventArgs)
                If sender Is ButtonNextView Then
                    If Not IgnoreNextViewClick Then
                        Dim WS As System.Windows.Forms.View = ListView.View
                        Dim Find As Boolean
                        Do
                            Find = False
                            If WS = View.Tile Then WS = View.LargeIcon Else WS = WS + 1
                            Select Case WS
                                Case View.Details : Find = mButtonViewDetails IsNot Nothing
                                Case View.LargeIcon : Find = mButtonViewLarge IsNot Nothing
                                Case View.List : Find = mButtonViewList IsNot Nothing
                                Case View.SmallIcon : Find = mButtonViewSmall IsNot Nothing
                                Case View.Tile : Find = mButtonViewTile IsNot Nothing
                            End Select
                        Loop Until Find Or Buttons.Count < 2
                        View = WS
                    End If
                Else
                    If sender Is ButtonViewLarge Then
                        View = View.LargeIcon
                    ElseIf sender Is ButtonViewDetails Then
                        View = View.Details
                    ElseIf sender Is ButtonViewList Then
                        View = View.List
                    ElseIf sender Is ButtonViewSmall Then
                        View = View.SmallIcon
                    ElseIf sender Is ButtonViewTile Then
                        View = View.Tile
                    End If
                End If
            End Sub

        End Class

#End Region

#Region "ViewHelper"

        ''' <summary>
        ''' True when at least one item is selected. CanEdit, CanDelete and CanCopy all follow this
        ''' value.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property HasSelection() As Boolean
            Get
                Return SelectedIndices.Count > 0
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property FirstSelectedItem() As ListViewItem
            Get
                If HasSelection Then Return SelectedItems(0) Else Return Nothing
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property FirstSelectedTag() As Object
            Get
                If HasSelection Then Return SelectedItems(0).Tag Else Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Setting this also switches OwnerDraw, and the base control raises the draw overrides
        ''' above only while OwnerDraw is on.
        ''' </summary>
        Private mIsUserDrawn As Boolean
        <Category("Advanced"), Browsable(True)> _
        Public Property IsUserDrawn() As Boolean
            Get
                Return mIsUserDrawn
            End Get
            Set(ByVal value As Boolean)
                mIsUserDrawn = value
                OwnerDraw = value
            End Set
        End Property

        ''' <summary>
        ''' If the removed item had focus, selection and focus move to the item that now sits at its
        ''' index, or to the one before it when the last item was removed. Example: with three
        ''' items, removing focused index 2 leaves two items and selects index 1. Removing an
        ''' unfocused item leaves the selection as it was.
        ''' </summary>
        Public Sub RemoveItem(ByVal Item As ListViewItem)
            Dim IsFocused As Boolean = Item.Focused
            Dim Index As Integer = Item.Index
            Items.Remove(Item)
            If IsFocused AndAlso Items.Count Then
                If Index > Items.Count - 1 Then Index = Index - 1
                Items(Index).Selected = True
                Items(Index).Focused = True
            End If
        End Sub

        ''' <summary>
        ''' Reads True only while MoveUp or MoveDown takes an item out and puts it back, so handlers
        ''' raised during those steps can tell them apart from user actions.
        ''' </summary>
        Private mOnMoveItem As Boolean
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property OnMoveItem() As Boolean
            Get
                Return mOnMoveItem
            End Get
        End Property

        ''' <summary>
        ''' Index 0 is already at the top and is ignored. The item keeps selection and focus only if
        ''' it had focus before the move.
        ''' </summary>
        Public Sub MoveUp(ByVal Index As Integer)
            If Index > 0 Then
                mOnMoveItem = True
                Dim Item As ListViewItem = Items(Index)
                Dim IsFocused As Boolean = Item.Focused
                Items.Remove(Item)
                Items.Insert(Index - 1, Item)
                If IsFocused Then
                    Item.Selected = True
                    Item.Focused = True
                End If
                mOnMoveItem = False
            End If
        End Sub

        ''' <summary>
        ''' The last index is ignored because there is nothing below it to swap with.
        ''' </summary>
        Public Sub MoveDown(ByVal Index As Integer)
            If Index < Items.Count - 1 Then
                mOnMoveItem = True
                Dim Item As ListViewItem = Items(Index)
                Dim IsFocused As Boolean = Item.Focused
                Items.Remove(Item)
                Items.Insert(Index + 1, Item)
                If IsFocused Then
                    Item.Selected = True
                    Item.Focused = True
                End If
                mOnMoveItem = False
            End If
        End Sub

#End Region

#End Region

        ''' <summary>
        ''' GetLayout and SetLayout raise both events with the same args object, AfterLayout only
        ''' after any BeforeLayout cancel has been checked.
        ''' </summary>
        Public Event AfterLayout As ILayoutControl.AfterLayoutEventHandler Implements ILayoutControl.AfterLayout
        Public Event BeforeLayout As ILayoutControl.BeforeLayoutEventHandler Implements ILayoutControl.BeforeLayout

    End Class

End Namespace
