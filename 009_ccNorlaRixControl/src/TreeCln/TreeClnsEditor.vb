' Stacks a fixed number of TreeClnEditor levels vertically, each docked to the top with a thin
' splitter below it, and keeps at most one of them expanded at a time. The level list is built on
' first access to TreeClnEditors. That build links each level to the next as parent and child, so
' selecting an item in one level fills the next level with that item's Items. Expanding a level
' first saves the level that is currently open, and the switch goes ahead only if that save
' succeeds. Child editor events are forwarded as this control's own events, and level heights are
' summed into MinimumSize. Each change of the open level is recorded with the UnDoMaster when one
' is set.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports cc.NorlaRix
Imports cc.NorlaRix.Control.UnDo
Namespace TreeCln
Partial Public Class TreeClnsEditor
    Inherits System.Windows.Forms.UserControl
    Implements ITreeClnsEditor
#Region "NHP Members"
    ''' <summary>
    ''' True while the open level is being saved during a switch; it blocks nested expansions and
    ''' item-selection handling until the save and the collapse are done.
    ''' </summary>
    Private OnSave As Boolean
    Private FocusCount As Integer
    ''' <summary>
    ''' Last splitter Y seen while dragging; zero means no drag is in progress, so the next
    ''' SplitterMoving takes a fresh snapshot of the panel heights.
    ''' </summary>
    Private LastY As Integer
    ''' <summary>
    ''' Panel heights of the expanded editor, captured at the start of a splitter drag and compared
    ''' against in SplitterMoved.
    ''' </summary>
    Private mTopPanelH As Integer
    Private mValuePanelH As Integer
    Private mBottomPanelH As Integer
#End Region
#Region "ITreeClnsEditor implementation"
    ' Ereignis
#Region "Events"
    Public Event SelectedItemChanging(sender As Object, e As TreeClnCancelEventArgs) Implements ITreeClnsEditor.SelectedItemChanging
    Public Event SelectedItemChanged(sender As Object, e As TreeClnEventArgs) Implements ITreeClnsEditor.SelectedItemChanged
    Public Event ItemSelected(sender As Object, e As TreeClnEventArgs) Implements ITreeClnsEditor.ItemSelected
    ''' <summary>
    ''' Shadows the base focus events so focus is reported for the group as a whole, raised from the
    ''' child editors' focus handlers and from Enter and Leave.
    ''' </summary>
    Public Shadows Event GotFocus(sender As Object, e As EventArgs)
    Public Shadows Event LostFocus(sender As Object, e As EventArgs)
    Public Event MinimumHeightChanged(sender As Object, e As EventArgs) Implements ITreeClnsEditor.MinimumHeightChanged
    Public Event Changed(sender As Object, e As TreeClnEventArgs) Implements ITreeClnsEditor.Changed
    Public Event Collapsed(sender As Object, e As TreeClnEventArgs) Implements ITreeClnsEditor.Collapsed
    Public Event Expanded(sender As Object, e As TreeClnEventArgs) Implements ITreeClnsEditor.Expanded
#End Region
#Region "Event Handler"
    Private Sub TreeClnEditor_Changed(sender As Object, e As TreeClnEventArgs)
        RaiseEvent Changed(Me, e)
    End Sub
    Private Sub TreeClnEditor_Collapsing(sender As Object, e As TreeClnCancelEventArgs)
    End Sub
    ''' <summary>
    ''' Hides the splitter and border of the level that collapsed, recomputes the minimum height and
    ''' records the state with the undo master as an after entry.
    ''' </summary>
    Private Sub TreeClnEditor_Collapsed(sender As Object, e As TreeClnEventArgs)
        With CType(e.Editor, TreeClnEditor)
            If .Splitter IsNot Nothing Then .Splitter.Visible = False
            .BorderStyle = BorderStyle.None
        End With
        SetMinimumSize()
        RaiseEvent Collapsed(Me, e)
        UpdateUndo(False)
    End Sub
    Private Sub TreeClnEditor_Expanding(sender As Object, e As TreeClnCancelEventArgs)
        ' Wurde der übergeordnete Editor verändert?
        If e.Editor.ParentEditor IsNot Nothing Then
            ' A lower level may not open while the level above holds no TreeCln or an empty one.
            If e.Editor.ParentEditor.TreeCln Is Nothing OrElse e.Editor.ParentEditor.TreeCln.IsEmpty Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' A request arriving during the save below is a nested expansion and is refused.
        If OnSave Then
            e.Cancel = True
            Exit Sub
        End If
        SuspendLayout()
        Dim OldEditor As TreeClnEditor = ExpandedEditor
        If OldEditor IsNot Nothing Then
            ' OnSave stays set across Save and Collapse so that events they raise are ignored here
            ' and in ItemSelected.
            OnSave = True
            If OldEditor.Save() = True Then
                ' On success the two levels trade heights: an old level 300 high and a new one 40
                ' high leave the old at 40 before collapsing and the new at 312.
                Dim h As Integer = OldEditor.Height
                Dim x As Integer = e.Editor.Control.Height
                OldEditor.Height = x
                e.Editor.Control.Height = h + 12
                OldEditor.Collapse()
                SetMinimumSize()
            Else
                ' A failed save keeps the old level open and gives it focus again.
                e.Cancel = True
                OldEditor.Focus()
            End If
            OnSave = False
        End If
        ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Shows the new level's splitter and collapses every other expanded level so only one stays
    ''' open, then raises Expanded and records an undo before entry.
    ''' </summary>
    Private Sub TreeClnEditor_Expanded(sender As Object, e As TreeClnEventArgs)
        Dim Edit As TreeClnEditor = CType(e.Editor, TreeClnEditor)
        If Edit.Splitter IsNot Nothing Then Edit.Splitter.Visible = True
        SuspendLayout()
        ' Edit is reused as the loop variable; the comparison with e.Editor skips the level that
        ' was just expanded.
        For Each Edit In TreeClnEditors
            If Edit Is e.Editor Then
            ElseIf Edit.IsExpanded Then
                Edit.Collapse()
            End If
        Next Edit
        SetMinimumSize()
        ResumeLayout(False)
        Refresh()
        RaiseEvent Expanded(Me, e)
        UpdateUndo(True)
    End Sub
    Private Sub TreeClnEditor_MinimumHeightChanged(sender As Object, e As TreeClnEventArgs)
        SetMinimumSize()
    End Sub
    ''' <summary>
    ''' Both branches add the full height, so H and S are equal: the sum of all level heights, e.g.
    ''' levels of 250, 30 and 30 give 310. MinimumSize is reset and MinimumHeightChanged raised only
    ''' when that sum differs, and the control grows, never shrinks, to fit it.
    ''' </summary>
    Private Sub SetMinimumSize()
        Dim H As Integer
        Dim S As Integer
        For Each Edit As TreeClnEditor In TreeClnEditors
            If Edit.IsExpanded Then
                H += Edit.Height
            Else
                H += Edit.Height
            End If
            S += Edit.Height
        Next Edit
        SuspendLayout()
        If MinimumSize.Height <> H Then
            MinimumSize = New Size(0, H)
            RaiseEvent MinimumHeightChanged(Me, New EventArgs)
        End If
        If Height < S Then Height = S
        ResumeLayout(False)
    End Sub
    Private Sub TreeClnEditor_SelectedItemChanging(sender As Object, e As TreeClnCancelEventArgs)
        RaiseEvent SelectedItemChanging(Me, e)
    End Sub
    Private Sub TreeClnEditor_SelectedItemChanged(sender As Object, e As TreeClnEventArgs)
        RaiseEvent SelectedItemChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Keeps the child level in step with the selection. Nothing happens without a child level. An
    ''' empty editor leaves the child filled with Nothing and its value panel disabled. Otherwise
    ''' the child is refilled with the active item's Items only when it does not already show that
    ''' collection. If it already shows them, or there is no active item, the child just takes
    ''' focus.
    ''' </summary>
    Private Sub TreeClnEditor_ItemSelected(sender As Object, e As TreeClnEventArgs)
        If OnSave Then Exit Sub
        If e.Editor.ChildEditor Is Nothing Then
        ElseIf e.Editor.IsEmpty = True Then
            e.Editor.ChildEditor.Panels.ValuePanel.Enabled = False
            e.Editor.ChildEditor.Fill(Me, Nothing)
        ElseIf e.Editor.ActiveItem IsNot Nothing AndAlso e.Editor.ChildEditor.TreeCln IsNot e.Editor.ActiveItem.Items Then
            e.Editor.ChildEditor.Panels.ValuePanel.Enabled = True
            e.Editor.ChildEditor.Fill(Me, e.Editor.ActiveItem.Items)
        Else
            e.Editor.ChildEditor.Focus()
        End If
        RaiseEvent ItemSelected(Me, e)
    End Sub
    Private Sub TreeClnEditor_GotFocus(sender As Object, e As EventArgs)
        Dim Edit As TreeClnEditor
        FocusCount += 1
        Edit = DirectCast(sender, TreeClnEditor)
        ' Color.Empty means no focus colour, and the value panel keeps its colour.
        If Not FocusBackColor.IsEmpty Then Edit.ValuePanel1.BackColor = FocusBackColor
        RaiseEvent GotFocus(Me, New EventArgs)
    End Sub
    Private Sub TreeClnEditor_LostFocus(sender As Object, e As EventArgs)
        FocusCount -= 1
        If Not FocusBackColor.IsEmpty Then
            ' Restores the colour captured in mBackColor when FocusBackColor or SplitterColor was
            ' last assigned.
            DirectCast(sender, TreeClnEditor).ValuePanel1.BackColor = mBackColor
            Refresh()
        End If
        RaiseEvent LostFocus(Me, New EventArgs)
    End Sub
    Private Sub Splitter_SplitterMoving(sender As Object, e As System.Windows.Forms.SplitterEventArgs)
        ' SplitterMoving fires repeatedly during a drag; only the first call, with LastY still 0,
        ' takes the snapshot.
        If LastY = 0 Then
            SetValuesH(False)
        End If
        LastY = e.Y
    End Sub
    ''' <summary>
    ''' True resets the snapshot and LastY so the next drag starts fresh; False reads the three
    ''' panel heights from ExpandedEditor, which must then be set.
    ''' </summary>
    Private Sub SetValuesH(ToClear As Boolean)
        If ToClear Then
            mTopPanelH = 0
            mValuePanelH = 0
            mBottomPanelH = 0
            LastY = 0
        Else
            With ExpandedEditor.Panels
                mTopPanelH = .TopPanelHeight
                mValuePanelH = .ValuePanelHeight
                mBottomPanelH = .BottomPanelHeight
            End With
        End If
    End Sub
    Private Sub Splitter_SplitterMoved(sender As Object, e As SplitterEventArgs)
        ' Turns the final drag position into an editor height below the top panel: LastY 300,
        ' editor Top 50 and top panel 40 give 210.
        Dim h As Integer = LastY - ExpandedEditor.Top - mTopPanelH
        ' A non-zero bottom panel height converts to True here.
        If ExpandedEditor.Panels.BottomPanelHeight Then
            With ExpandedEditor.Panels.BottomPanel
                ' If the bottom panel kept its snapshot height, the drag resized the editor, so
                ' the bottom panel is subtracted (210 − 60 = 150) before applying. Otherwise the
                ' bottom panel itself was resized, and only its new height is stored.
                If mBottomPanelH = .Control.Height Then
                    h -= mBottomPanelH
                    SetEditorHeight(h)
                Else
                    .ExpandedHeight = .Control.Height
                End If
            End With
        Else
            SetEditorHeight(h)
        End If
        SetValuesH(True)
    End Sub
    ''' <summary>
    ''' Applies the height to every level, not only the open one, so whichever level opens next uses
    ''' it; does nothing while all levels are collapsed.
    ''' </summary>
    Public Sub SetEditorHeight(Value As Integer) Implements ITreeClnsEditor.SetEditorHeight
        Dim Edit As TreeClnEditor
        If IsExpanded Then
            For Each Edit In TreeClnEditors
                Edit.ExpandedHeight = Value
            Next
            SetMinimumSize()
        End If
    End Sub
    ''' <summary>
    ''' Walks down the child chain. Each child is enabled only if the changed editor and every level
    ''' in between are non-empty: level 0 filled and level 1 empty enables level 1 but disables
    ''' level 2.
    ''' </summary>
    Private Sub TreeClnEditor_TextChanged(sender As Object, e As EventArgs) Handles TreeClnEditor1.TextChanged
        Dim Edit As TreeClnEditor = DirectCast(sender, TreeClnEditor)
        Dim ToEnable As Boolean = Not Edit.IsEmpty
        While Edit.ChildEditor IsNot Nothing
            Edit.ChildEditor.Enabled = ToEnable AndAlso Not Edit.IsEmpty
            Edit = CType(Edit.ChildEditor, TreeClnEditor)
        End While
    End Sub
    Private Sub TreeClnsEditor_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        RaiseEvent GotFocus(Me, New EventArgs)
    End Sub
    Private Sub TreeClnsEditor_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' Leaving the control collapses the open level, except the root level while it is empty;
        ' LostFocus is raised only when a collapse happened.
        If CollapseLastEditor Then
            If IsExpanded Then
                If ExpandedEditor.ParentEditor IsNot Nothing OrElse Not ExpandedEditor.IsEmpty Then
                    ExpandedEditor.Collapse()
                    RaiseEvent LostFocus(Me, New EventArgs)
                End If
            End If
        End If
    End Sub
#End Region
#Region "Load"
    Public Sub Fill(TreeCln As ITreeCln) Implements ITreeClnsEditor.Fill
        ' Before the levels exist, Clear does nothing and the TreeClnEditors access below builds
        ' them.
        If mMaxTreeClnLevels = 0 Then MaxTreeClnLevels = 2
        Clear()
        TreeClnEditors(0).Fill(Me, TreeCln)
    End Sub
    ''' <summary>
    ''' Once the levels are built, this empties the root level and expands it.
    ''' </summary>
    Public Sub Clear() Implements ITreeClnsEditor.Clear
        If Initialized Then
            TreeClnEditors(0).Clear()
            TreeClnEditors(0).Expand()
        End If
    End Sub
#End Region
#Region "Expand"
    ''' <summary>
    ''' Returns True on the first expanded level; with none, the getter ends without Return and
    ''' yields False.
    ''' </summary>
    Public ReadOnly Property IsExpanded() As Boolean Implements ITreeClnsEditor.IsExpanded
        Get
            For Each Edit As TreeClnEditor In TreeClnEditors
                If Edit.IsExpanded Then Return True
            Next
        End Get
    End Property
    Public ReadOnly Property ExpandedEditor As TreeClnEditor Implements ITreeClnsEditor.ExpandedEditor
        Get
            For Each Edit As TreeClnEditor In TreeClnEditors
                If Edit.IsExpanded Then Return Edit
            Next
            Return Nothing
        End Get
    End Property
#End Region
#Region "Save"
    Public Function Save() As Boolean Implements ITreeClnsEditor.Save
        ' With no level open there is nothing to save, so True is returned.
        If ExpandedEditor IsNot Nothing Then Return ExpandedEditor.Save() Else Return True
    End Function
#End Region
#Region "UnDo"
    ''' <summary>
    ''' The undo record carries only a level index; undoing reopens and focuses that level, leaving
    ''' it alone if it is already open.
    ''' </summary>
    Public Sub UnDo(Item As IUnDoInfo) Implements ITreeClnsEditor.UnDo
        Dim Info As UnDoInfo = CType(Item.Value, UnDoInfo)
        Dim Edit As TreeClnEditor = TreeClnEditors(Info.ExtendedInd)
        If Not Edit.IsExpanded Then
            Edit.Expand()
            Edit.Focus()
        End If
    End Sub
    Public Property UnDoText As String Implements ITreeClnsEditor.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(Value As String)
            mUnDoText = Value
        End Set
    End Property
    Private mUnDoText As String
    Private HasUnDo As Boolean
    Private mUnDoMaster As UnDoMaster
    Public Property UnDoMaster As UnDoMaster Implements ITreeClnsEditor.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(Value As UnDoMaster)
            ' Passes the master to every level and remembers whether undo recording is active.
            mUnDoMaster = Value
            HasUnDo = Value IsNot Nothing
            Dim TreeClnEd As TreeClnEditor
            For Each TreeClnEd In TreeClnEditors
                TreeClnEd.UnDoMaster = Value
            Next
        End Set
    End Property
    ''' <summary>
    ''' Undo payload holding the index of the open level; two payloads count as changed only when
    ''' the indexes differ, compared late-bound on Object.
    ''' </summary>
    Private Class UnDoInfo
        Implements IUnDoComparer
        Public ExtendedInd As Integer
        Public Function IsChanged(A As Object, B As Object) As Boolean Implements IUnDoComparer.IsChanged
            Return Not (A.ExtendedInd = B.ExtendedInd)
        End Function
    End Class
    ''' <summary>
    ''' Expansions are recorded with SetBefore and collapses with SetAfter, with the same info
    ''' object passed as both values; nothing is recorded without an UnDoMaster.
    ''' </summary>
    Private Sub UpdateUndo(IsGot As Boolean)
        If HasUnDo Then
            Dim Info = New UnDoInfo
            Info.ExtendedInd = ExpandedEditorIndex()
            Dim ActDescr As String = cc.To.Language( _
                "Bereichswechsel",
                "Cambio sezione",
                "Section change")
            If IsGot Then
                UnDoMaster.SetBefore(Me, Info, Info, ActDescr)
            Else
                UnDoMaster.SetAfter(Me, Info, Info, ActDescr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zero-based position of the first expanded level; with none open the loop ends and the
    ''' Integer default 0 is returned.
    ''' </summary>
    Private Function ExpandedEditorIndex() As Integer
        Dim Edit As TreeClnEditor
        Dim Ind As Integer
        For Each Edit In TreeClnEditors
            If Edit.IsExpanded Then Return Ind
            Ind += 1
        Next
    End Function
#End Region
#End Region
#Region "TreeClnEditor"
    Public ReadOnly Property Control As System.Windows.Forms.Control Implements ITreeClnsEditor.Control
        Get
            Return Me
        End Get
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property TreeClnEditors As List(Of TreeClnEditor) Implements ITreeClnsEditor.TreeClnEditors
        Get
            ' The field is assigned before FillEditors runs, so the accesses inside it reach the
            ' list being filled instead of starting another build.
            If mTreeClnEditors Is Nothing Then
                mTreeClnEditors = New List(Of TreeClnEditor)
                FillEditors()
            End If
            Return mTreeClnEditors
        End Get
    End Property
    Private mTreeClnEditors As List(Of TreeClnEditor)
    Private Splitters As New List(Of cc.NorlaRix.Control.Standard.Splitter)
#Region "Create Editors"
    ''' <summary>
    ''' Rebuilds the level and splitter lists from the hosted controls. Surplus editors beyond
    ''' MaxTreeClnLevels are removed one at a time and the scan restarts, because Controls cannot
    ''' change under a running For Each.
    ''' </summary>
    Private Sub FillEditors()
        Dim Edit As TreeClnEditor
        Dim Split As cc.NorlaRix.Control.Standard.Splitter
        Dim Cont As System.Windows.Forms.Control
        Dim EditInd As Integer
        Dim ToReset As Boolean
        SuspendLayout()
        Do
            ToReset = False
            EditInd = 0
            TreeClnEditors.Clear()
            Splitters.Clear()
            For Each Cont In Me.Controls
                If TypeOf Cont Is TreeClnEditor Then
                    EditInd += 1
                    If EditInd > MaxTreeClnLevels Then
                        Me.Controls.Remove(Cont)
                        ToReset = True
                        Exit For
                    Else
                        TreeClnEditors.Add(Cont)
                        AddToHandler(CType(Cont, TreeClnEditor))
                    End If
                ElseIf TypeOf Cont Is System.Windows.Forms.Splitter Then
                    Splitters.Add(Cont)
                End If
            Next
        Loop While ToReset
        For Each Edit In TreeClnEditors
            Edit.Fill(Me)
            ' EditInd holds the number of editors found, not a position, so only a lone
            ' pre-existing editor is expanded here.
            If EditInd = 1 Then
                Edit.Expand()
            Else
                Edit.Collapse()
            End If
            Edit.Dock = DockStyle.Top
            Edit.SetParentEditor(Nothing)
            Edit.SetChildEditor(Nothing)
        Next
        ' Weitere Editors?
        If EditInd < mMaxTreeClnLevels Then
            ' Adds collapsed levels up to MaxTreeClnLevels: one found with a maximum of 3 adds
            ' two.
            For i As Integer = EditInd + 1 To MaxTreeClnLevels
                Edit = New TreeClnEditor()
                Edit.Dock = DockStyle.Top
                Edit.Fill(Me)
                Edit.Collapse()
                Me.Controls.Add(Edit)
                TreeClnEditors.Add(Edit)
                AddToHandler(Edit)
            Next
        End If
        ' Adds splitters until there is one per level.
        For i As Integer = Splitters.Count To TreeClnEditors.Count - 1
            Split = New cc.NorlaRix.Control.Standard.Splitter()
            Split.Dock = DockStyle.Top
            Split.Height = 1
            Split.BackColor = SystemColors.ActiveCaption
            Splitters.Add(Split)
            Me.Controls.Add(Split)
        Next
        TreeClnEditors(0).ReadOnly = False
        ' Links neighbours so level i+1 is the child of level i.
        For i As Integer = 0 To TreeClnEditors.Count - 2
            TreeClnEditors(i).SetChildEditor(TreeClnEditors(i + 1))
            TreeClnEditors(i + 1).SetParentEditor(TreeClnEditors(i))
        Next i
        ' Bringing each editor and then its splitter to the front stacks them from the top in that
        ' order, because docked controls are laid out in reverse z-order. Only the root level and
        ' its splitter start enabled and visible.
        For i As Integer = 0 To TreeClnEditors.Count - 1
            RemoveHandler Splitters(i).SplitterMoved, AddressOf Splitter_SplitterMoved
            RemoveHandler Splitters(i).SplitterMoving, AddressOf Splitter_SplitterMoving
            AddHandler Splitters(i).SplitterMoved, AddressOf Splitter_SplitterMoved
            AddHandler Splitters(i).SplitterMoving, AddressOf Splitter_SplitterMoving
            TreeClnEditors(i).BackColor = BackColor
            TreeClnEditors(i).BringToFront()
            TreeClnEditors(i).CaptionPanelWidth = CaptionPanelWidth
            Splitters(i).BringToFront()
            TreeClnEditors(i).Enabled = i = 0
            Splitters(i).Height = 1
            Splitters(i).Visible = i = 0
            Splitters(i).BackColor = SystemColors.Control
            Splitters(i).PaddingColor = SplitterColor
            Splitters(i).PaddingLeft = CaptionPanelWidth - 2
            TreeClnEditors(i).Splitter = Splitters(i)
        Next
        SetMinimumSize()
        ResumeLayout(False)
        Initialized = True
    End Sub
    Private Sub AddToHandler(Editor As TreeClnEditor)
        ' Wegen DesignerMöditäten sicherheitshalber RemoveHandler
        RemoveHandler Editor.Changed, AddressOf TreeClnEditor_Changed
        RemoveHandler Editor.Collapsing, AddressOf TreeClnEditor_Collapsing
        RemoveHandler Editor.Collapsed, AddressOf TreeClnEditor_Collapsed
        RemoveHandler Editor.Expanding, AddressOf TreeClnEditor_Expanding
        RemoveHandler Editor.Expanded, AddressOf TreeClnEditor_Expanded
        RemoveHandler Editor.SelectedItemChanged, AddressOf TreeClnEditor_SelectedItemChanged
        RemoveHandler Editor.GotFocus, AddressOf TreeClnEditor_GotFocus
        RemoveHandler Editor.LostFocus, AddressOf TreeClnEditor_LostFocus
        RemoveHandler Editor.TextChanged, AddressOf TreeClnEditor_TextChanged
        RemoveHandler Editor.ItemSelected, AddressOf TreeClnEditor_ItemSelected
        RemoveHandler Editor.MinimumHeightChanged, AddressOf TreeClnEditor_MinimumHeightChanged
        ' Wires every forwarded event, so each level's changes, focus, selection and expansion
        ' reach this control.
        AddHandler Editor.Changed, AddressOf TreeClnEditor_Changed
        AddHandler Editor.Collapsing, AddressOf TreeClnEditor_Collapsing
        AddHandler Editor.Collapsed, AddressOf TreeClnEditor_Collapsed
        AddHandler Editor.Expanding, AddressOf TreeClnEditor_Expanding
        AddHandler Editor.Expanded, AddressOf TreeClnEditor_Expanded
        AddHandler Editor.SelectedItemChanged, AddressOf TreeClnEditor_SelectedItemChanged
        AddHandler Editor.GotFocus, AddressOf TreeClnEditor_GotFocus
        AddHandler Editor.LostFocus, AddressOf TreeClnEditor_LostFocus
        AddHandler Editor.TextChanged, AddressOf TreeClnEditor_TextChanged
        AddHandler Editor.ItemSelected, AddressOf TreeClnEditor_ItemSelected
        AddHandler Editor.MinimumHeightChanged, AddressOf TreeClnEditor_MinimumHeightChanged
    End Sub
#End Region
#Region "Properties"
    <Category("Advanced")>
    Public Property MaxTreeClnLevels As Integer
        Get
            ' A stored 0 is read as 2; changing the value does not rebuild levels that already
            ' exist.
            If mMaxTreeClnLevels = 0 Then mMaxTreeClnLevels = 2
            Return mMaxTreeClnLevels
        End Get
        Set(Value As Integer)
            mMaxTreeClnLevels = Value
        End Set
    End Property
    Private mMaxTreeClnLevels As Integer
    Private Initialized As Boolean
    <Category("Advanced")>
    Public Property FocusBackColor As Color Implements ITreeClnsEditor.FocusBackColor
        Get
            Return mFocusBackColor
        End Get
        Set(Value As Color)
            ' Also snapshots the current BackColor, which LostFocus uses to restore a level's
            ' value panel.
            mBackColor = BackColor
            mFocusBackColor = Value
        End Set
    End Property
    Private mBackColor As Color
    Private mFocusBackColor As Color
    <Category("Advanced")>
    Public Property SplitterColor As Color Implements ITreeClnsEditor.SplitterColor
        Get
            Return mSplitterColor
        End Get
        Set(Value As Color)
            ' Also refreshes the restore colour; the splitter colour itself reaches the splitters
            ' only while FillEditors runs.
            mBackColor = BackColor
            mSplitterColor = Value
        End Set
    End Property
    Private mSplitterColor As Color = SystemColors.ActiveCaption
    <Category("Advanced")>
    Public Property CanReorder As Boolean Implements ITreeClnsEditor.CanReorder
        Get
            Return mCanReorder
        End Get
        Set(Value As Boolean)
            mCanReorder = Value
        End Set
    End Property
    Private mCanReorder As Boolean
    <Category("Advanced")>
    Public Property CollapseLastEditor As Boolean
        Get
            Return mCollapseLastEditor
        End Get
        Set(Value As Boolean)
            mCollapseLastEditor = Value
        End Set
    End Property
    Private mCollapseLastEditor As Boolean = False
    <Category("Advanced")>
    Public Shadows Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(Value As Color)
            MyBase.BackColor = Value
            ' Checks the field rather than TreeClnEditors, so setting the colour does not trigger
            ' building the levels.
            If mTreeClnEditors IsNot Nothing Then
                For Each Edit As TreeClnEditor In TreeClnEditors
                    Edit.BackColor = Value
                Next
            End If
        End Set
    End Property
    <Category("Advanced")>
    Public Property CaptionPanelWidth As Integer Implements ITreeClnsEditor.CaptionPanelWidth
        Get
            Return mCaptionPanelWidth
        End Get
        Set(Value As Integer)
            mCaptionPanelWidth = Value
            ' Pushes the width to the levels only after they are built; FillEditors applies it at
            ' build time, with splitter padding of width minus 2.
            If Initialized Then
                For Each Edit As TreeClnEditor In TreeClnEditors
                    Edit.CaptionPanelWidth = Value
                Next
            End If
        End Set
    End Property
    Private mCaptionPanelWidth As Integer
    <Category("Advanced")>
    Public Property NewEntryText As String Implements ITreeClnsEditor.NewEntryText
        Get
            Return mNewEntryText
        End Get
        Set(Value As String)
            mNewEntryText = Value
        End Set
    End Property
    Private mNewEntryText As String
#End Region
#End Region
End Class
End Namespace
