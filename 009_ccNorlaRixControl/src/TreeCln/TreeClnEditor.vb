' A user control edits one tree-cln item through a set of panels (caption, top, value, bottom and
' their splitters), all reached through the lazily built Panels object. As child controls are
' added it subscribes to their events. It re-raises selection, change and save events from the
' panels as its own, with itself as sender. Expanded or collapsed state decides which panels are
' visible, the border style and the height. Fill must run first, because Collapse, Expand,
' DoLayout and SetOptimalSize do nothing while Parent is Nothing. When an UnDoMaster is set, each
' focus visit records the expanded state before and after, and UnDo restores it.
Imports cc.NorlaRix.Control.UnDo
Imports cc.NorlaRix.Control.Standard
Namespace TreeCln
Public Class TreeClnEditor
    Implements ITreeClnEditor

    Private CollapseBackColor As Color
    ''' <summary>
    ''' Mirrors whether UnDoMaster is non-null. It is set only in the UnDoMaster setter and checked
    ''' by UpDateUndo, so focus changes record nothing when no master is assigned.
    ''' </summary>
    Private HasUnDo As Boolean
    ''' <summary>
    ''' Starts True, so the editor counts as expanded before any Collapse. FirstDone in Expand still
    ''' lets the first Expand run its panel setup despite this.
    ''' </summary>
    Private mIsExpanded As Boolean = True
    Private mSplitter As System.Windows.Forms.Splitter
    ''' <summary>
    ''' Default expanded height. The ExpandedHeight getter raises it to MinHeight when smaller; with
    ''' zero-height top and bottom panels MinHeight is 140, so 168 stays.
    ''' </summary>
    Private mExpandedHeight As Integer = 168
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Created on first read of Panels and reused for the lifetime of the editor.
    ''' </summary>
    Private mPanels As ITreeClnEditorPanels

    ''' <summary>
    ''' Written only through the Clipboard property, which raises ClipboardChanged on every
    ''' assignment, even when the same item is assigned again.
    ''' </summary>
    Private mClipboard As ITreeClnItem

    Public Event ClipboardChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnCancelEventArgs) Implements ITreeClnEditor.ClipboardChanged

    ''' <summary>
    ''' Restores only the expanded state from a snapshot made by UpDateUndo. Item.Value must be an
    ''' UnDoInfo, or CType throws InvalidCastException. The restore goes through Expand and
    ''' Collapse, so their Expanding and Collapsing listeners can still cancel it.
    ''' </summary>
    Public Sub UnDo(ByVal Item As cc.NorlaRix.Control.UnDo.IUnDoInfo) Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDo
        Dim Info As UnDoInfo = CType(Item.Value, UnDoInfo)
        If IsExpanded <> Info.IsExpanded Then
            If Info.IsExpanded Then
                Expand()
            Else
                Collapse()
            End If
        End If
    End Sub

    Private mUnDoText As String

    Private mUnDoMaster As cc.NorlaRix.Control.Undo.UnDoMaster

    ''' <summary>
    ''' The snapshot taken on Enter becomes the undo "before" state and the one taken on Leave the
    ''' "after" state, so one undo step spans one focus visit.
    ''' </summary>
    Private Sub TreeClnEditor_Enter1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        UpDateUndo(True)
    End Sub
    Private Sub TreeClnEditor_Leave1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        UpDateUndo(False)
    End Sub
    ''' <summary>
    ''' Builds a fresh UnDoInfo holding the current IsExpanded and passes that same instance in both
    ''' argument positions of SetBefore or SetAfter.
    ''' </summary>
    Private Sub UpDateUndo(ByVal IsGot As Boolean)
        If HasUnDo Then
            Dim Info As New UnDoInfo
            Info.IsExpanded = IsExpanded
            If IsGot Then
                UnDoMaster.SetBefore(Me, Info, Info)
            Else
                UnDoMaster.SetAfter(Me, Info, Info)
            End If
        End If
    End Sub

    Private Sub ValuePanel_Collapsing(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
    End Sub

    Private Sub ValuePanel_Expanding(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
    End Sub

    ''' <summary>
    ''' The value panel reports a new optimal height, so the editor recomputes its own height and
    ''' minimum size.
    ''' </summary>
    Private Sub ValuePanel_HeightOptimized(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        SetOptimalSize()
    End Sub

    ''' <summary>
    ''' The forwarding handlers below replace the panel sender with Me, so outside listeners see the
    ''' editor rather than the inner panel.
    ''' </summary>
    Private Sub ValuePanel_ItemSelected(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        RaiseEvent ItemSelected(Me, e)
    End Sub

    ''' <summary>
    ''' The same args object is passed on, so a Cancel set by an editor listener is visible to the
    ''' value panel that raised the event.
    ''' </summary>
    Private Sub ValuePanel_SelectedItemChanging(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnCancelEventArgs)
        RaiseEvent SelectedItemChanging(Me, e)
    End Sub

    Private Sub ValuePanel_SelectedItemChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        RaiseEvent SelectedItemChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Shared by the value panel and every extension panel, so a change in any of them surfaces as
    ''' the editor's Changed event.
    ''' </summary>
    Private Sub Panel_Changed(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        RaiseEvent Changed(Me, e)
    End Sub

    Private Sub Panel_Saved(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        RaiseEvent Saved(Me, e)
    End Sub

    Private Sub ValuePanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        SetOptimalSize()
    End Sub

    ''' <summary>
    ''' Runs only when expanded and after Fill. The height is top height plus the value panel's
    ''' expanded height plus bottom height, and the minimum height is MinHeight. Example: top 20,
    ''' value 200, bottom 30 gives Height 250 and minimum 140+20+30=190. MinimumHeightChanged fires
    ''' only when the minimum actually changes.
    ''' </summary>
    Private Sub SetOptimalSize()
        If IsExpanded Then
            Dim Height As Integer
            If Not Parent Is Nothing Then
                Height += Panels.TopPanelHeight
                Height += Panels.ValuePanel.ExpandedHeight
                Height += Panels.BottomPanelHeight
                Dim MinimumHeight As Integer = MinHeight
                If Me.MinimumSize.Height <> MinimumHeight Then
                    Me.MinimumSize = New Size(0, MinimumHeight)
                    RaiseEvent MinimumHeightChanged(Me, New TreeClnEventArgs(Me))
                End If
                Me.Height = Height
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wires panels as they are placed in the control. The value-panel test comes first, so a
    ''' control implementing both panel interfaces only gets value-panel handlers. Splitters are
    ''' matched by the library's own Splitter type, not the Windows Forms one.
    ''' </summary>
    Private Sub TreeClnEditor_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        If TypeOf (e.Control) Is ITreeClnEditorValuePanel Then
            AddToHandler(CType(e.Control, ITreeClnEditorValuePanel))
        ElseIf TypeOf (e.Control) Is ITreeClnEditorExtentionPanel Then
            AddToExtHandler(CType(e.Control, ITreeClnEditorExtentionPanel))
        ElseIf TypeOf (e.Control) Is cc.NorlaRix.Control.Standard.Splitter Then
            With CType(e.Control, cc.NorlaRix.Control.Standard.Splitter)
                AddHandler .SplitterMoving, AddressOf Splitter_SplitterMoving
                AddHandler .SplitterMoved, AddressOf Splitter_SplitterMoved
            End With
        End If
    End Sub

    ''' <summary>
    ''' Also hooks the resize of the panel's underlying Control, so any size change of the value
    ''' panel leads to SetOptimalSize.
    ''' </summary>
    Private Sub AddToHandler(ByVal Editor As ITreeClnEditorValuePanel)
        AddHandler Editor.Collapsing, AddressOf ValuePanel_Collapsing
        AddHandler Editor.Changed, AddressOf Panel_Changed
        AddHandler Editor.Saved, AddressOf Panel_Saved
        AddHandler Editor.Expanding, AddressOf ValuePanel_Expanding
        AddHandler Editor.SelectedItemChanging, AddressOf ValuePanel_SelectedItemChanging
        AddHandler Editor.SelectedItemChanged, AddressOf ValuePanel_SelectedItemChanged
        AddHandler Editor.Control.Resize, AddressOf ValuePanel_Resize
        AddHandler Editor.ItemSelected, AddressOf ValuePanel_ItemSelected
        AddHandler Editor.HeightOptimized, AddressOf ValuePanel_HeightOptimized
    End Sub

    ''' <summary>
    ''' Removing each handler before adding it keeps exactly one subscription if the same extension
    ''' panel is added again. RemoveHandler on a delegate that is not subscribed does nothing.
    ''' </summary>
    Private Sub AddToExtHandler(ByVal Editor As ITreeClnEditorExtentionPanel)
        RemoveHandler Editor.Changed, AddressOf Panel_Changed
        RemoveHandler Editor.Saved, AddressOf Panel_Saved
        RemoveHandler Editor.HeightChanged, AddressOf ExtentionPanel_HeightChanged
        RemoveHandler Editor.ExtentionSelected, AddressOf ExtentionPanel_ExtentionSelected
        RemoveHandler Editor.Collapsed, AddressOf ExtentionPanel_Collapsed
        RemoveHandler Editor.Expanded, AddressOf ExtentionPanel_Expanded
        AddHandler Editor.Changed, AddressOf Panel_Changed
        AddHandler Editor.Saved, AddressOf Panel_Saved
        AddHandler Editor.HeightChanged, AddressOf ExtentionPanel_HeightChanged
        AddHandler Editor.ExtentionSelected, AddressOf ExtentionPanel_ExtentionSelected
        AddHandler Editor.Collapsed, AddressOf ExtentionPanel_Collapsed
        AddHandler Editor.Expanded, AddressOf ExtentionPanel_Expanded
    End Sub

    Private Sub Splitter_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
    End Sub
    ''' <summary>
    ''' A moved top splitter stores the top panel's new height as its expanded height. A moved
    ''' bottom splitter first sizes the editor for the bottom panel's stored expanded height, then
    ''' forces that height onto the bottom control. It then sizes the editor again from the
    ''' control's real height, in case the control adjusted it, and finally passes the resulting
    ''' value panel height to the parent editor.
    ''' </summary>
    Private Sub Splitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        If Panels.TopSplitter Is sender Then
            With Panels.TopPanel
                .ExpandedHeight = .Control.Height
            End With
        ElseIf Panels.BottomSplitter Is sender Then
            Dim Height As Integer = Panels.ValuePanelHeight
            Me.Height = Height + Panels.TopPanelHeight + Panels.BottomPanel.ExpandedHeight
            Panels.BottomPanel.Control.Height = Panels.BottomPanel.ExpandedHeight
            Me.Height = Height + Panels.TopPanelHeight + Panels.BottomPanel.Control.Height
            Height = Panels.ValuePanelHeight
            Me.Parent.SetEditorHeight(Height)
        End If
    End Sub

    ''' <summary>
    ''' Layout is suspended so the direct height sum and the following SetOptimalSize settle in one
    ''' pass. ResumeLayout(False) does not force an immediate layout.
    ''' </summary>
    Private Sub ExtentionPanel_HeightChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        Me.SuspendLayout()
        Me.Height = Panels.TopPanelHeight + Panels.ValuePanelHeight + Panels.BottomPanelHeight + 2
        SetOptimalSize()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Hides the collapsed panel's splitter so it cannot be dragged, then returns focus to the
    ''' value panel.
    ''' </summary>
    Private Sub ExtentionPanel_Collapsed(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        With CType(sender, ITreeClnEditorExtentionPanel)
            If Not .Splitter Is Nothing Then
                .Splitter.Visible = False
            End If
        End With
        Panels.ValuePanel.Focus()
    End Sub

    ''' <summary>
    ''' Shows the panel's splitter again. The null check covers extension panels that have no
    ''' splitter.
    ''' </summary>
    Private Sub ExtentionPanel_Expanded(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        Me.SuspendLayout()
        With CType(sender, ITreeClnEditorExtentionPanel)
            If Not .Splitter Is Nothing Then
                .Splitter.Visible = True
            End If
        End With
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Asks the value panel to Update after an extension was chosen.
    ''' </summary>
    Private Sub ExtentionPanel_ExtentionSelected(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs)
        Panels.ValuePanel.Update()
    End Sub

    ''' <summary>
    ''' Feeds the shadowed GotFocus event below. A second Enter handler above does the undo
    ''' bookkeeping.
    ''' </summary>
    Private Sub TreeClnEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        RaiseEvent GotFocus(Me, New System.EventArgs)
    End Sub

    Private Sub TreeClnEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        RaiseEvent LostFocus(Me, New System.EventArgs)
    End Sub

    Private Sub TreeClnEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

    ''' <summary>
    ''' The editor height becomes the value panel height plus the top panel height; the bottom panel
    ''' is not added here.
    ''' </summary>
    Friend Sub SetHeightToListBoxHeight()
        If Not Me.ValuePanel1 Is Nothing Then
            Me.ValuePanel1.SetHeightToListBoxHeight()
            Me.Height = Me.ValuePanel1.Height + Panels.TopPanelHeight
        End If
    End Sub


    Public Event Collapsed(ByVal sender As Object, ByVal e As TreeClnEventArgs) Implements ITreeClnEditor.Collapsed

    Public Event Collapsing(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditor.Collapsing

    Public Event Expanded(ByVal sender As Object, ByVal e As TreeClnEventArgs) Implements ITreeClnEditor.Expanded

    Public Event Expanding(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditor.Expanding

    Public Event SelectedItemChanging(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs) Implements ITreeClnEditor.SelectedItemChanging

    Public Event SelectedItemChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs) Implements ITreeClnEditor.SelectedItemChanged

    ''' <summary>
    ''' Shadows hides Control.GotFocus. Listeners using a TreeClnEditor reference get this event,
    ''' raised from Enter, and LostFocus likewise from Leave.
    ''' </summary>
    Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)

    Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As EventArgs)

    Public Event ItemSelected(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs) Implements ITreeClnEditor.ItemSelected

    Public Event MinimumHeightChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs) Implements ITreeClnEditor.MinimumHeightChanged

    Public Event Changed(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs) Implements ITreeClnEditor.Changed

    Public Event Saved(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.TreeCln.TreeClnEventArgs) Implements ITreeClnEditor.Saved

    ''' <summary>
    ''' Only stored and returned; nothing else in this class reads it. By contrast ItemCaption is
    ''' backed by the caption panel's Text.
    ''' </summary>
    Private mItemsCaption As String
    <System.ComponentModel.Category("Advanced")> _
    Public Property ItemCaption() As String Implements ITreeClnEditor.ItemCaption
        Get
            Return Panels.CaptionPanel.Text
        End Get
        Set(ByVal Value As String)
            Panels.CaptionPanel.Text = Value
        End Set
    End Property

    <System.ComponentModel.Category("Advanced")> _
    Public Property ItemsCaption() As String Implements ITreeClnEditor.ItemsCaption
        Get
            Return mItemsCaption
        End Get
        Set(ByVal Value As String)
            mItemsCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides the base BackColor. Only a set made through a TreeClnEditor reference also
    ''' colours the caption panel and ValuePanel1.
    ''' </summary>
    <System.ComponentModel.Category("Advanced")> _
    Public Overloads Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            MyBase.BackColor = Value
            Me.CaptionPanel.BackColor = Value
            Me.ValuePanel1.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigned only in Fill. Inside this class Parent means this ITreeClnsEditor, not the Windows
    ''' Forms parent control.
    ''' </summary>
    Dim mParent As ITreeClnsEditor
    Public ReadOnly Property Parent() As ITreeClnsEditor Implements ITreeClnEditor.Parent
        Get
            Return mParent
        End Get
    End Property

    Dim mTreeCln As ITreeCln

    Public ReadOnly Property TreeCln() As ITreeCln Implements ITreeClnEditor.TreeCln
        Get
            Return mTreeCln
        End Get
    End Property

    ''' <summary>
    ''' Set through SetParentEditor. Fill reads it to decide whether the value panel starts
    ''' read-only.
    ''' </summary>
    Dim mParentEditor As ITreeClnEditor

    Public ReadOnly Property ParentEditor() As ITreeClnEditor Implements ITreeClnEditor.ParentEditor
        Get
            Return mParentEditor
        End Get
    End Property

    Dim mChildEditor As ITreeClnEditor

    Public ReadOnly Property ChildEditor() As ITreeClnEditor Implements ITreeClnEditor.ChildEditor
        Get
            Return mChildEditor
        End Get
    End Property

    ''' <summary>
    ''' Only stored and returned; no code in this class uses the alignment.
    ''' </summary>
    Dim mMoveButtonsAlignment As cc.NorlaRix.Control.VerticalAlignment
    Public Property MoveButtonsAlignment() As cc.NorlaRix.Control.VerticalAlignment Implements ITreeClnEditor.MoveButtonsAlignment
        Get
            Return mMoveButtonsAlignment
        End Get
        Set(ByVal Value As cc.NorlaRix.Control.VerticalAlignment)
            mMoveButtonsAlignment = Value
        End Set
    End Property

    ''' <summary>
    ''' ReadOnly and Enabled both pass straight through to the value panel, so caption and extension
    ''' panels keep their own state.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean Implements ITreeClnEditor.[ReadOnly]
        Get
            Return Panels.ValuePanel.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            Panels.ValuePanel.ReadOnly = Value
        End Set
    End Property

    Public Property Enabled() As Boolean Implements ITreeClnEditor.Enabled
        Get
            Return Panels.ValuePanel.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Panels.ValuePanel.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the caption panel's control width. DoLayout writes this value back to the
    ''' same control.
    ''' </summary>
    <System.ComponentModel.Category("Advanced")> _
    Public Property CaptionPanelWidth() As Integer Implements ITreeClnEditor.CaptionPanelWidth
        Get
            Return Panels.CaptionPanel.Control.Width
        End Get
        Set(ByVal Value As Integer)
            Panels.CaptionPanel.Control.Width = Value
        End Set
    End Property

    Protected Friend Sub SetChildEditor(ByVal Value As ITreeClnEditor)
        Me.mChildEditor = Value
    End Sub

    Protected Friend Sub SetParentEditor(ByVal Value As ITreeClnEditor)
        Me.mParentEditor = Value
    End Sub

#Region "IEdditorComponent Members"

    ''' <summary>
    ''' Stays False until the first Expand that is not cancelled. Because mIsExpanded starts True,
    ''' the first Expand would otherwise be skipped.
    ''' </summary>
    Private FirstDone As Boolean
    ''' <summary>
    ''' Acts only when expanded and after Fill, and lets Collapsing listeners cancel. It hides the
    ''' top and bottom panels, collapses the value panel, and sets the minimum size to MinWidth by
    ''' 22. The height becomes CollapsedHeight, which is at least 24. Collapsed is raised with the
    ''' same args before layout resumes.
    ''' </summary>
    Public Function Collapse() As Boolean Implements ITreeClnEditor.Collapse
        If IsExpanded AndAlso (Not Parent Is Nothing) Then
            Dim Args As New TreeClnCancelEventArgs(Me)
            RaiseEvent Collapsing(Me, Args)
            If Not Args.Cancel Then
                SuspendLayout()
                mIsExpanded = False
                If Not Panels.TopPanel Is Nothing Then
                    Panels.TopPanel.Control.Visible = False
                End If
                Panels.ValuePanel.Collapse()
                If Not Panels.BottomPanel Is Nothing Then
                    Panels.BottomPanel.Control.Visible = False
                End If
                MinimumSize = New Size(MinWidth, 22)
                Height = CollapsedHeight
                DoLayout()
                RaiseEvent Collapsed(Me, Args)
                ResumeLayout(False)
            End If
        End If
    End Function

    ''' <summary>
    ''' Not (IsExpanded And FirstDone) is true when collapsed or when no expand has run yet. Unlike
    ''' Collapse, it calls Show on the top and bottom panels, and it does not set Height or suspend
    ''' layout itself.
    ''' </summary>
    Public Function Expand() As Boolean Implements ITreeClnEditor.Expand
        If Not (IsExpanded And FirstDone) AndAlso (Not Parent Is Nothing) Then
            Dim Args As New TreeClnCancelEventArgs(Me)
            RaiseEvent Expanding(Me, Args)
            If Not Args.Cancel Then
                mIsExpanded = True
                If Not Panels.TopPanel Is Nothing Then
                    Panels.TopPanel.Show()
                End If
                If Not Panels.BottomPanel Is Nothing Then
                    Panels.BottomPanel.Show()
                End If
                Panels.ValuePanel.Expand()
                FirstDone = True
                DoLayout()
                RaiseEvent Expanded(Me, Args)
            End If
        End If
    End Function

    ''' <summary>
    ''' The border switches only when the parent has a non-empty FocusBackColor: Fixed3D while
    ''' expanded, None while collapsed.
    ''' </summary>
    Private Sub DoLayout()
        If Not Parent Is Nothing Then
            Panels.CaptionPanel.Control.Width = CaptionPanelWidth
            If Not Parent.FocusBackColor.IsEmpty Then
                If IsExpanded Then
                    Me.BorderStyle = BorderStyle.Fixed3D
                Else
                    Me.BorderStyle = BorderStyle.None
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: the value panel's minimum width is 100 and the caption is 80 wide, so the collapsed
    ''' editor is at least 180 wide.
    ''' </summary>
    Private ReadOnly Property MinWidth() As Integer
        Get
            Return Panels.ValuePanel.Control.MinimumSize.Width + CaptionPanelWidth
        End Get
    End Property

    ''' <summary>
    ''' A base of 140 plus the current top and bottom panel heights, used for the expanded minimum
    ''' and for clamping ExpandedHeight.
    ''' </summary>
    Private ReadOnly Property MinHeight() As Integer
        Get
            Dim Height As Integer = 140
            Height += Panels.TopPanelHeight
            Height += Panels.BottomPanelHeight
            Return Height
        End Get
    End Property

    ''' <summary>
    ''' The getter raises the stored value to 24 and keeps the raised value. Setting 10 and then
    ''' reading gives 24, and the field holds 24 from then on.
    ''' </summary>
    Private mCollapsedHeight As Integer
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CollapsedHeight() As Integer Implements ITreeClnEditor.CollapsedHeight
        Get
            Dim FinalHeight As Integer = 24
            If mCollapsedHeight < FinalHeight Then
                mCollapsedHeight = FinalHeight
            End If
            Return mCollapsedHeight
        End Get
        Set(ByVal Value As Integer)
            mCollapsedHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter clamps to MinHeight on read: a stored 100 with a top of 20 and a bottom of 0
    ''' returns 160. The setter stores the raw value, resizes the editor to value plus top and
    ''' bottom while expanded, and passes the value to the value panel.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ExpandedHeight() As Integer Implements ITreeClnEditor.ExpandedHeight
        Get
            If mExpandedHeight < MinHeight Then mExpandedHeight = MinHeight
            Return mExpandedHeight
        End Get
        Set(ByVal Value As Integer)
            mExpandedHeight = Value
            If IsExpanded Then
                Me.Height = Value + Panels.TopPanelHeight + Panels.BottomPanelHeight
            End If
            If Not Me.Panels.ValuePanel Is Nothing Then
                Me.Panels.ValuePanel.ExpandedHeight = Value
            End If
        End Set
    End Property

#End Region


    Private Sub TreeClnEditor_MinimumHeightChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs) Handles Me.MinimumHeightChanged

    End Sub

#Region "ITreeClnEditor Members"

    ''' <summary>
    ''' Parent is assigned before DoLayout because DoLayout does nothing without it.
    ''' </summary>
    Public Sub Fill(ByVal Parent As ITreeClnsEditor)
        mParent = Parent
        DoLayout()
        Me.ValuePanel1.Fill(Me)
    End Sub

    ''' <summary>
    ''' A top-level editor is editable. A child editor is read-only while its parent editor has no
    ''' item or an empty one. mTreeCln is assigned before the panel's Fill, so TreeCln already
    ''' returns the new item during that call.
    ''' </summary>
    Public Sub Fill(ByVal Parent As ITreeClnsEditor, ByVal TreeCln As ITreeCln) Implements ITreeClnEditor.Fill
        Fill(Parent)
        If ParentEditor Is Nothing Then
            Panels.ValuePanel.ReadOnly = False
        Else
            Panels.ValuePanel.ReadOnly = ParentEditor.TreeCln Is Nothing OrElse ParentEditor.TreeCln.IsEmpty
        End If
        mTreeCln = TreeCln
        Panels.ValuePanel.Fill(Me, TreeCln)
    End Sub

    Public Sub Clear() Implements ITreeClnEditor.Clear
        Panels.ValuePanel.Clear()
    End Sub

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AutoComleteList() As System.Collections.ArrayList Implements ITreeClnEditor.AutoComleteList
        Get
            Return Panels.ValuePanel.AutoComleteList
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            Panels.ValuePanel.AutoComleteList = Value
        End Set
    End Property


    ''' <summary>
    ''' Saves in order: top, bottom, then value. The first failing extension panel stops the
    ''' sequence and returns False. Otherwise the value panel's result is returned.
    ''' </summary>
    Public Function Save() As Boolean Implements ITreeClnEditor.Save
        Dim Result As Boolean
        Dim ok As Boolean = True
        If Not Panels.TopPanel Is Nothing Then
            ok = Panels.TopPanel.Save
        End If
        If ok Then
            If Not Panels.BottomPanel Is Nothing Then
                ok = Panels.BottomPanel.Save
            End If
            If ok Then
                Result = Panels.ValuePanel.Save
            End If
        End If
        Return Result
    End Function

    Public ReadOnly Property ActiveItem() As ITreeClnItem Implements ITreeClnEditor.ActiveItem
        Get
            Return Panels.ValuePanel.ActiveItem
        End Get
    End Property

    Public Sub DoInsert() Implements ITreeClnEditor.DoInsert
        Panels.ValuePanel.DoInsert()
    End Sub

    Friend Property Splitter() As System.Windows.Forms.Splitter
        Get
            Return mSplitter
        End Get
        Set(ByVal Value As System.Windows.Forms.Splitter)
            mSplitter = Value
        End Set
    End Property

    Public ReadOnly Property IsExpanded() As Boolean Implements ITreeClnEditor.IsExpanded
        Get
            Return mIsExpanded
        End Get
    End Property

    Public Shadows Sub Focus() Implements ITreeClnEditor.Focus
        Panels.ValuePanel.Focus()
    End Sub

    Public ReadOnly Property IsEmpty() As Boolean Implements ITreeClnEditor.IsEmpty
        Get
            Return Panels.ValuePanel.IsEmpty
        End Get
    End Property

    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements ITreeClnEditor.Control
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "ITreeClnEditor Members"

    ''' <summary>
    ''' Passes Me to TreeClnEditorPanels, and every member here shares that one instance.
    ''' </summary>
    Public ReadOnly Property Panels() As ITreeClnEditorPanels Implements ITreeClnEditor.Panels
        Get
            If mPanels Is Nothing Then
                mPanels = New TreeClnEditorPanels(Me)
            End If
            Return mPanels
        End Get
    End Property

    Public Property Clipboard() As ITreeClnItem Implements ITreeClnEditor.Clipboard
        Get
            Return mClipboard
        End Get
        Set(ByVal Value As ITreeClnItem)
            mClipboard = Value
            RaiseEvent ClipboardChanged(Me, New TreeClnCancelEventArgs(Me))
        End Set
    End Property

    ''' <summary>
    ''' HasUnDo follows the new value, and the master is also handed to the panels, so clearing it
    ''' stops focus-based recording here and reaches the panels too.
    ''' </summary>
    Public Property UnDoMaster() As cc.NorlaRix.Control.UnDo.UnDoMaster Implements ITreeClnEditor.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(ByVal Value As cc.NorlaRix.Control.UnDo.UnDoMaster)
            mUnDoMaster = Value
            HasUnDo = Not Value Is Nothing
            Panels.UnDoMaster = Value
        End Set
    End Property

    Public Property UnDoText() As String Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(ByVal Value As String)
            mUnDoText = Value
        End Set
    End Property

    ''' <summary>
    ''' A snapshot of the expanded flag only. IsChanged reads IsExpanded from both Object arguments
    ''' by late binding, so each argument must expose that member, and it returns True when they
    ''' differ.
    ''' </summary>
    Private Class UnDoInfo
        Implements cc.NorlaRix.Control.UnDo.IUnDoComparer
        Public IsExpanded As Boolean
        Public Function IsChanged(ByVal A As Object, ByVal B As Object) As Boolean Implements cc.NorlaRix.Control.UnDo.IUnDoComparer.IsChanged
            Return Not A.IsExpanded = B.IsExpanded
        End Function
    End Class

#End Region

End Class
End Namespace
