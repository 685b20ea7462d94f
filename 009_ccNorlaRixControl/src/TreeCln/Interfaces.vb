Imports cc.NorlaRix.Control.UnDo

Namespace TreeCln
    ''' <summary>
    ''' One level of a multi-level list: its items, each holding the next level in Items.
    ''' </summary>
    Public Interface ITreeCln
        Inherits IEnumerable
        Default ReadOnly Property Item(ByVal IdNum As Long) As ITreeClnItem
        ReadOnly Property Count() As Integer
        ReadOnly Property IsEmpty() As Boolean
        Property ActiveItem() As ITreeClnItem
        Function Add() As ITreeClnItem
        Function Paste(ByVal Item As ITreeClnItem) As ITreeClnItem
        Sub Remove(ByVal Item As ITreeClnItem)
        Sub MoveUp(ByVal Index As Integer)
        Sub MoveDown(ByVal Index As Integer)
        Function ToArray() As ITreeClnItem()
    End Interface

    Public Interface ITreeClnItem
        Property Text() As String
        ReadOnly Property Items() As ITreeCln
        Function Clone() As ITreeClnItem
    End Interface

    ''' <summary>
    ''' The editor of all levels: one ITreeClnEditor per level, one level open at a time.
    ''' </summary>
    Public Interface ITreeClnsEditor
        Inherits IUndoableObject
        Event SelectedItemChanging(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event SelectedItemChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event ItemSelected(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event MinimumHeightChanged(ByVal sender As Object, ByVal e As EventArgs)
        Event Changed(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Collapsed(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Expanded(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Sub Fill(ByVal TreeCln As ITreeCln)
        Sub Clear()
        Function Save() As Boolean
        ReadOnly Property IsExpanded() As Boolean
        ReadOnly Property ExpandedEditor() As TreeClnEditor
        ReadOnly Property Control() As System.Windows.Forms.Control
        ReadOnly Property TreeClnEditors() As List(Of TreeClnEditor)
        Property CanReorder() As Boolean
        Property CaptionPanelWidth() As Integer
        Property NewEntryText() As String
        Property FocusBackColor() As Color
        Property SplitterColor() As Color
        Sub SetEditorHeight(ByVal Value As Integer)
    End Interface

    ''' <summary>
    ''' The editor of one level: caption, value panel and optional extension panels.
    ''' </summary>
    Public Interface ITreeClnEditor
        Inherits IUndoableObject
        Event ClipboardChanged(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event Collapsed(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Collapsing(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event Expanded(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Expanding(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event SelectedItemChanging(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event SelectedItemChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event ItemSelected(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event MinimumHeightChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Changed(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Saved(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Property ItemCaption() As String
        Property ItemsCaption() As String
        ReadOnly Property Parent() As ITreeClnsEditor
        ReadOnly Property TreeCln() As ITreeCln
        ReadOnly Property ParentEditor() As ITreeClnEditor
        ReadOnly Property ChildEditor() As ITreeClnEditor
        ReadOnly Property Panels() As ITreeClnEditorPanels
        Property MoveButtonsAlignment() As VerticalAlignment
        Property [ReadOnly]() As Boolean
        Property Enabled() As Boolean
        Property CaptionPanelWidth() As Integer
        Property CollapsedHeight() As Integer
        Property ExpandedHeight() As Integer
        Property AutoComleteList() As ArrayList
        ReadOnly Property ActiveItem() As ITreeClnItem
        ReadOnly Property IsExpanded() As Boolean
        ReadOnly Property IsEmpty() As Boolean
        ReadOnly Property Control() As System.Windows.Forms.Control
        Property Clipboard() As ITreeClnItem
        Function Collapse() As Boolean
        Function Expand() As Boolean
        Sub Fill(ByVal Parent As ITreeClnsEditor, ByVal TreeCln As ITreeCln)
        Sub Clear()
        Function Save() As Boolean
        Sub DoInsert()
        Sub Focus()
    End Interface

    ''' <summary>
    ''' The panels of one level's editor, docked in its control.
    ''' </summary>
    Public Interface ITreeClnEditorPanels
        Inherits IUndoableObject
        Property CaptionPanel() As ITreeClnEditorCaptionPanel
        Property ValuePanel() As ITreeClnEditorValuePanel
        Property TopPanel() As ITreeClnEditorExtentionPanel
        Property BottomPanel() As ITreeClnEditorExtentionPanel
        ReadOnly Property TopSplitter() As Standard.Splitter
        ReadOnly Property BottomSplitter() As Standard.Splitter
        ReadOnly Property TopPanelHeight() As Integer
        ReadOnly Property BottomPanelHeight() As Integer
        ReadOnly Property ValuePanelHeight() As Integer
    End Interface

    Public Interface ITreeClnEditorCaptionPanel
        Property Text() As String
        ReadOnly Property Control() As System.Windows.Forms.Control
    End Interface

    ''' <summary>
    ''' The list of a level with its entry text box and edit buttons.
    ''' </summary>
    Public Interface ITreeClnEditorValuePanel
        Inherits IUndoableObject
        Event ItemSelected(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event ItemRemoved(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event AfterSelectionChange(ByVal sender As Object, ByVal e As TreeClnItemEventArgs)
        Event SelectedItemChanging(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event SelectedItemChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event HeightOptimized(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event AfterMenuStripInitialized(ByVal sender As Object, ByVal e As Menu.ContextMenuEventArgs)
        Event Changed(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Saved(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event Collapsed(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event Collapsing(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event Expanded(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        Event Expanding(ByVal sender As Object, ByVal e As TreeClnCancelEventArgs)
        ReadOnly Property Parent() As ITreeClnEditor
        ReadOnly Property IsChanged() As Boolean
        ReadOnly Property Control() As System.Windows.Forms.Control
        Property ExpandedHeight() As Integer
        Property [ReadOnly]() As Boolean
        Property Enabled() As Boolean
        Property AutoComleteList() As ArrayList
        Property ActiveItem() As ITreeClnItem
        ReadOnly Property IsEmpty() As Boolean
        Function Collapse() As Boolean
        Function Expand() As Boolean
        Sub Fill(ByVal Parent As ITreeClnEditor, ByVal TreeCln As ITreeCln)
        Sub Clear()
        Function Save() As Boolean
        Sub DoInsert()
        Sub Focus()
        Sub Update()
    End Interface

    ''' <summary>
    ''' An optional panel above or below a level's value panel, with its own splitter.
    ''' </summary>
    Public Interface ITreeClnEditorExtentionPanel
        Inherits IUndoableObject
        Event Changed(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Saved(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event HeightChanged(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event ExtentionSelected(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Collapsed(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        Event Expanded(ByVal sender As Object, ByVal e As TreeClnEventArgs)
        ReadOnly Property Control() As System.Windows.Forms.Control
        Property ExpandedHeight() As Integer
        Property Splitter() As Standard.Splitter
        Sub Fill(ByVal Editor As ITreeClnEditor)
        Sub Show()
        Function Save() As Boolean
    End Interface
End Namespace
