' Keeps track of the caption, value, top and bottom panels inside a tree editor's control, plus
' two splitters. Each panel getter first finds an existing child control by interface and then
' caches it. Each setter removes the old panel, copies its bounds to the new one, adds the new one
' and calls DoDock, which rebuilds the whole docking order. The undo master set here is passed on
' to the panels found at that moment.
Option Explicit On
Imports cc.NorlaRix.Control.TreeCln
Imports cc.NorlaRix.Control.Standard
Imports cc.NorlaRix.Control.UnDo

Namespace TreeCln
Public Class TreeClnEditorPanels : Implements ITreeClnEditorPanels, IUndoableObject
    ''' <summary>
    ''' Every member dereferences this editor, so it must not be Nothing; panels are found in and
    ''' added to its Control.Controls collection.
    ''' </summary>
    Public Sub New(TreeClnEditor As ITreeClnEditor)
        Me.TreeClnEditor = TreeClnEditor
    End Sub
    Private TreeClnEditor As ITreeClnEditor
    Private mCaptionPanel As ITreeClnEditorCaptionPanel
    Private mValuePanel As ITreeClnEditorValuePanel
    Private mTopPanel As ITreeClnEditorExtentionPanel
    Private mBottomPanel As ITreeClnEditorExtentionPanel
    Private mTopSplitter As Splitter
    Private mBottomSplitter As Splitter
    Public Property CaptionPanel As ITreeClnEditorCaptionPanel Implements ITreeClnEditorPanels.CaptionPanel
        Get
            ' Finds the first child that implements the caption interface and caches it. While no
            ' such child exists, each read scans again and returns Nothing.
            If mCaptionPanel Is Nothing Then
                For Each ctrl As System.Windows.Forms.Control In TreeClnEditor.Control.Controls
                    If TypeOf ctrl Is ITreeClnEditorCaptionPanel Then
                        mCaptionPanel = ctrl
                        Exit For
                    End If
                Next
            End If
            Return mCaptionPanel
        End Get
        Set(value As ITreeClnEditorCaptionPanel)
            ' Reading through the getter rather than the field means a panel already present among
            ' the children is found and replaced even if it was never cached.
            Dim OldPanel = CaptionPanel
            If Not OldPanel Is Nothing Then
                ' The panel object is passed where a Control is expected, so every panel must
                ' itself be a control.
                TreeClnEditor.Control.Controls.Remove(OldPanel)
                If Not value Is Nothing Then
                    ' The new panel takes the old panel's bounds before it is added and docked.
                    value.Control.Bounds = OldPanel.Control.Bounds
                End If
            End If
            ' Setting Nothing removes the old panel and clears the cache, so the next read scans
            ' again and may pick up another matching child.
            mCaptionPanel = value
            If Not value Is Nothing Then
                TreeClnEditor.Control.Controls.Add(value)
                ' Adding a control changes the z-order that docking depends on, so every panel is
                ' stacked again.
                DoDock()
            End If
        End Set
    End Property


    Public Property ValuePanel As ITreeClnEditorValuePanel Implements ITreeClnEditorPanels.ValuePanel
        Get
            If mValuePanel Is Nothing Then
                For Each ctrl As System.Windows.Forms.Control In TreeClnEditor.Control.Controls
                    If TypeOf ctrl Is ITreeClnEditorValuePanel Then
                        mValuePanel = ctrl
                        Exit For
                    End If
                Next
            End If
            Return mValuePanel
        End Get
        Set(value As ITreeClnEditorValuePanel)
            ' Follows the same replace sequence as CaptionPanel: remove the old panel, copy its
            ' bounds, cache the new one, add it and dock again.
            Dim OldPanel = ValuePanel
            If Not OldPanel Is Nothing Then
                TreeClnEditor.Control.Controls.Remove(OldPanel)
                If Not value Is Nothing Then
                    value.Control.Bounds = OldPanel.Control.Bounds
                End If
            End If
            mValuePanel = value
            If Not value Is Nothing Then
                TreeClnEditor.Control.Controls.Add(value)
                DoDock()
            End If

        End Set
    End Property

    Public Property TopPanel As ITreeClnEditorExtentionPanel Implements ITreeClnEditorPanels.TopPanel
        Get
            If mTopPanel Is Nothing Then
                For Each ctrl As System.Windows.Forms.Control In TreeClnEditor.Control.Controls
                    ' Top and bottom panels share one interface, so Dock tells them apart; only a
                    ' Top-docked one counts as the top panel.
                    If TypeOf ctrl Is ITreeClnEditorExtentionPanel AndAlso ctrl.Dock = DockStyle.Top Then
                        mTopPanel = ctrl
                        Exit For
                    End If
                Next
            End If
            Return mTopPanel
        End Get
        Set(value As ITreeClnEditorExtentionPanel)
            Dim OldPanel = TopPanel
            If Not OldPanel Is Nothing Then
                TreeClnEditor.Control.Controls.Remove(OldPanel)
                If Not value Is Nothing Then
                    value.Control.Bounds = OldPanel.Control.Bounds
                End If
            End If
            mTopPanel = value
            If Not value Is Nothing Then
                TreeClnEditor.Control.Controls.Add(value)
                DoDock()
                ' Fill runs only after the panel has a parent and is docked, and it receives the
                ' owning editor.
                value.Fill(TreeClnEditor)
            End If
        End Set
    End Property

    Public Property BottomPanel As ITreeClnEditorExtentionPanel Implements ITreeClnEditorPanels.BottomPanel
        Get
            If mBottomPanel Is Nothing Then
                For Each ctrl As System.Windows.Forms.Control In TreeClnEditor.Control.Controls
                    ' Any extension panel not docked Top counts as the bottom one, including one
                    ' with Dock None.
                    If TypeOf ctrl Is ITreeClnEditorExtentionPanel AndAlso ctrl.Dock <> DockStyle.Top Then
                        mBottomPanel = ctrl
                        Exit For
                    End If
                Next
            End If
            Return mBottomPanel
        End Get
        Set(value As ITreeClnEditorExtentionPanel)
            Dim OldPanel = BottomPanel
            If Not OldPanel Is Nothing Then
                TreeClnEditor.Control.Controls.Remove(OldPanel)
                If Not value Is Nothing Then
                    value.Control.Bounds = OldPanel.Control.Bounds
                End If
            End If
            mBottomPanel = value
            If Not value Is Nothing Then
                TreeClnEditor.Control.Controls.Add(value)
                DoDock()
                value.Fill(TreeClnEditor)
            End If
        End Set
    End Property

    ''' <summary>
    ''' WinForms docks children from the back of the z-order to the front, and BringToFront moves a
    ''' control to the front. This sequence therefore docks the top panel, then its splitter under
    ''' it, then the bottom panel and the splitter above it, then the caption on the left, and
    ''' finally lets the value panel fill what remains.
    ''' </summary>
    Private Sub DoDock()
        If Not TopPanel Is Nothing Then
            TopPanel.Control.BringToFront()
            TopPanel.Control.Dock = DockStyle.Top
            ' Extension panels are shown only while the editor is expanded; the visibility of the
            ' caption and value panels is left unchanged.
            TopPanel.Control.Visible = TreeClnEditor.IsExpanded
            ' Reading TopSplitter creates it on first use, so docking a top panel is what adds the
            ' splitter to the editor.
            TopSplitter.BringToFront()
        End If
        If Not BottomPanel Is Nothing Then
            BottomPanel.Control.BringToFront()
            BottomPanel.Control.Dock = DockStyle.Bottom
            BottomPanel.Control.Visible = TreeClnEditor.IsExpanded
            BottomSplitter.BringToFront()
        End If
        If Not CaptionPanel Is Nothing Then
            CaptionPanel.Control.BringToFront()
            CaptionPanel.Control.Dock = DockStyle.Left
        End If
        If Not ValuePanel Is Nothing Then
            ValuePanel.Control.BringToFront()
            ValuePanel.Control.Dock = DockStyle.Fill
        End If

    End Sub
    Public ReadOnly Property TopSplitter As Splitter Implements ITreeClnEditorPanels.TopSplitter
        Get
            ' Created on the first read: hidden, one pixel high, docked Top and added to the
            ' editor's controls. For example, a caption width of 120 gives PaddingLeft 118.
            If mTopSplitter Is Nothing Then
                mTopSplitter = New Splitter
                mTopSplitter.PaddingLeft = TreeClnEditor.CaptionPanelWidth - 2
                mTopSplitter.PaddingColor = TreeClnEditor.Parent.SplitterColor
                mTopSplitter.Dock = DockStyle.Top
                mTopSplitter.Height = 1
                mTopSplitter.Visible = False
                TreeClnEditor.Control.Controls.Add(mTopSplitter)
                ' The splitter is linked to the top panel only when it is created. Because the
                ' setter caches the panel before calling DoDock, a panel set before the first read
                ' receives this splitter.
                If Not mTopPanel Is Nothing Then
                    mTopPanel.Splitter = mTopSplitter
                End If
            End If
            Return mTopSplitter
        End Get
    End Property

    Public ReadOnly Property BottomSplitter As Splitter Implements ITreeClnEditorPanels.BottomSplitter
        Get
            ' Built the same way as TopSplitter, but docked Bottom and linked to the bottom panel.
            If mBottomSplitter Is Nothing Then
                mBottomSplitter = New Splitter
                mBottomSplitter.PaddingLeft = TreeClnEditor.CaptionPanelWidth - 2
                mBottomSplitter.PaddingColor = TreeClnEditor.Parent.SplitterColor
                mBottomSplitter.Dock = DockStyle.Bottom
                mBottomSplitter.Height = 1
                mBottomSplitter.Visible = False
                TreeClnEditor.Control.Controls.Add(mBottomSplitter)
                If Not mBottomPanel Is Nothing Then
                    mBottomPanel.Splitter = mBottomSplitter
                End If
            End If
            Return mBottomSplitter
        End Get
    End Property

    Public ReadOnly Property TopPanelHeight As Integer Implements ITreeClnEditorPanels.TopPanelHeight
        Get
            ' Reads the field, not the getter, so no scan happens. A missing, uncached or hidden
            ' panel falls through to the default Integer return of 0.
            If Not mTopPanel Is Nothing AndAlso mTopPanel.Control.Visible Then
                Return mTopPanel.Control.Height
            End If
        End Get
    End Property

    Public ReadOnly Property BottomPanelHeight As Integer Implements ITreeClnEditorPanels.BottomPanelHeight
        Get
            ' Gives 0 unless a cached bottom panel is visible.
            If Not mBottomPanel Is Nothing AndAlso mBottomPanel.Control.Visible Then
                Return mBottomPanel.Control.Height
            End If
        End Get
    End Property

    Public ReadOnly Property ValuePanelHeight As Integer Implements ITreeClnEditorPanels.ValuePanelHeight
        Get
            ' Gives 0 unless a cached value panel is visible.
            If Not mValuePanel Is Nothing AndAlso mValuePanel.Control.Visible Then
                Return mValuePanel.Control.Height
            End If
        End Get
    End Property

    Public Sub UnDo(Item As IUnDoInfo) Implements IUndoableObject.UnDo

    End Sub

    Private mUnDoText As String
    Public Property UnDoText As String Implements IUndoableObject.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(value As String)
            mUnDoText = value
        End Set
    End Property

    Private mUnDoMaster As UnDoMaster
    Public Property UnDoMaster As UnDoMaster Implements IUndoableObject.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(value As UnDoMaster)
            ' Passes the master to the value, top and bottom panels through their getters, so
            ' children not yet cached are included. The caption panel is not given it, and panels
            ' set later are not updated here.
            mUnDoMaster = value
            If Not Me.ValuePanel Is Nothing Then
                ValuePanel.UnDoMaster = value
            End If

            If Not TopPanel Is Nothing Then
                TopPanel.UnDoMaster = value
            End If
            If Not BottomPanel Is Nothing Then
                BottomPanel.UnDoMaster = value
            End If
        End Set
    End Property

End Class
End Namespace
