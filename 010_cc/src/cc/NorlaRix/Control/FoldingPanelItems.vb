' Keeps an ordered list of folding panel items for one host control and lays them out as a
' vertical stack, with each visible item below the previous visible one and an item's managed
' control just under its header. The AddPanel overloads build or accept an item, raise a
' cancellable before-event, insert it, hook its expand and focus events, parent it to the host and
' position it with SetNewLocations. Expand changes come back through manPanel_AfterExpandChange,
' which can collapse the other items and restacks everything below the changed item with
' SetLocations. The shared OnLocation flag keeps the two layout passes from running inside each
' other, and each item's expanded state is stored in and restored from LayoutMaster under the key
' set by SetLayout.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports NorlaRix
Imports NorlaRix.Controls
Imports NorlaRix.Util

Namespace cc.NorlaRix.Control

Public Class FoldingPanelItems
    Inherits List(Of FoldingPanelItem)

#Region " Fields "

    ''' <summary>
    ''' Read by nearly every method for the host's width, settings and suspension state, so it must
    ''' be set before anything is added and is cleared by Quit.
    ''' </summary>
    Private WithEvents Context As FoldingPanelControlContext
    ''' <summary>
    ''' The control whose Controls collection receives the items and whose height SetNewLocations
    ''' adjusts.
    ''' </summary>
    Private ParentControl As System.Windows.Forms.Control
    ''' <summary>
    ''' Declared WithEvents so the Resize handler below is attached only when the host really is a
    ''' FoldingPanel; it stays Nothing otherwise and no resize tracking happens.
    ''' </summary>
    Private WithEvents FoldingPanel As FoldingPanel
    ''' <summary>
    ''' Vertical gap between an item's bottom and the top of its managed control.
    ''' </summary>
    Public PanelDistance As Integer = 1
    ''' <summary>
    ''' Vertical gap between the bottom of one visible item and the top of the next.
    ''' </summary>
    Public HostedControlDistance As Integer = 2
    Private mPreferedWidht As Integer
    Private mWidth As Integer

#End Region


#Region " Constructor "

    ''' <summary>
    ''' Used when the host is the FoldingPanel itself; the context comes from that panel, and Resize
    ''' events are tracked.
    ''' </summary>
    Public Sub New(ParentControl As FoldingPanel)

        Context = ParentControl.Context
        Me.ParentControl = ParentControl
        FoldingPanel = ParentControl
    End Sub

    ''' <summary>
    ''' Used for any host control; the TryCast leaves FoldingPanel as Nothing when the host isn't a
    ''' FoldingPanel.
    ''' </summary>
    Public Sub New(Context As FoldingPanelControlContext, ParentControl As System.Windows.Forms.Control)

        Me.Context = Context
        Me.ParentControl = ParentControl
        Me.FoldingPanel = TryCast(ParentControl, FoldingPanel)
    End Sub


    ''' <summary>
    ''' Matches either the generated item name ("pan" plus the control name) or the stored
    ''' ControlName, and returns the first match in list order, or Nothing.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ControlName As String) As FoldingPanelItem
        Get
            For Each _panelItem As FoldingPanelItem In Me
                If _panelItem.Name = "pan" + ControlName OrElse _panelItem.ControlName = ControlName Then
                    Return _panelItem
                End If
            Next
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Reference comparison against the hosted control; items without a managed control are
    ''' skipped, and Nothing is returned when none matches.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ManagedControl As System.Windows.Forms.Control) As FoldingPanelItem
        Get
            For Each _panelItem As FoldingPanelItem In Me
                If _panelItem.HasManagedControl AndAlso _panelItem.ManagedControl Is ManagedControl Then
                    Return _panelItem
                End If
            Next
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Compares ControlName only, unlike the name indexer, and returns -1 when nothing matches.
    ''' </summary>
    Public Function GetPanelIndexOf(ControlName As String) As Integer
        For Each _panelItem As FoldingPanelItem In Me
            If _panelItem.ControlName = ControlName Then
                Return IndexOf(_panelItem)
            End If
        Next
        Return -1
    End Function

#End Region


#Region " Properties "


    ''' <summary>
    ''' A positive value is used as the width of items added later; changing it relayouts from the
    ''' first item, and setting the same value again does nothing.
    ''' </summary>
    Public Property PreferedWidht As Integer
        Get
            Return mPreferedWidht
        End Get
        Set(value As Integer)
            If mPreferedWidht = value Then Exit Property
            mPreferedWidht = value
            If Count > 0 Then
                Me.SetLocations(Me.Item(0))
            End If
        End Set
    End Property


#End Region


#Region " Methods "


    Public Sub SetPanelBackColor(BackColor As Color)
        For Each _item As FoldingPanelItem In Me
            _item.PanelBackColor = BackColor
        Next
    End Sub

    ''' <summary>
    ''' Appends at the end; a negative DisplayIndex means append.
    ''' </summary>
    Public Function AddPanel(Text As String, ControlName As String) As FoldingPanelItem
        Return AddPanel(Text, ControlName, -1)
    End Function

    ''' <summary>
    ''' Builds a new item for a control known only by name, copies the host's close-button settings,
    ''' and adds it unless a BeforeAddPanelItem handler cancels. The item is returned in both cases,
    ''' so callers can't tell a cancelled add from the return value alone.
    ''' </summary>
    Public Function AddPanel(Text As String, ControlName As String, DisplayIndex As Integer) As FoldingPanelItem
        Dim _panelItem = New FoldingPanelItem
        _panelItem.Name = "pan" + ControlName
        _panelItem.ControlName = ControlName
        _panelItem.LabelText = Text
        _panelItem.Fill(Context, Text)
        _panelItem.ControlName = ControlName
        If Context.FoldingPanel.IsCloseButton Then
            _panelItem.IsCloseButton = True
            _panelItem.CloseButtonImage = Context.FoldingPanel.CloseButtonImage
        End If
        Dim _beforeArgs = New FoldingPanelItemBeforeEventArgs(_panelItem)
        DoBeforeAddPanelItem(_beforeArgs)
        If Not _beforeArgs.Cancel Then
            AddPanel(_panelItem, DisplayIndex)
            DoAfterAddPanelItem(_beforeArgs)
        End If
        Return _panelItem
    End Function

    Public Function AddPanel(Text As String, Control As System.Windows.Forms.Control) As FoldingPanelItem
        Return AddPanel(Text, Control, -1)
    End Function


    ''' <summary>
    ''' Same as the name-based overload but hosts a real control, whose Name supplies both the item
    ''' name and ControlName. The control is passed to AddChangeControl only when the add isn't
    ''' cancelled.
    ''' </summary>
    Public Function AddPanel(Text As String, Control As System.Windows.Forms.Control, DisplayIndex As Integer) As FoldingPanelItem
        Dim _panelItem = New FoldingPanelItem()
        _panelItem.LabelText = Text
        _panelItem.Name = "pan" + Control.Name
        _panelItem.ControlName = Control.Name
        _panelItem.Fill(Context, Text)
        _panelItem.ManagedControl = Control
        If Context.FoldingPanel.IsCloseButton Then
            _panelItem.IsCloseButton = True
            _panelItem.CloseButtonImage = Context.FoldingPanel.CloseButtonImage
        End If
        Dim _beforeArgs = New FoldingPanelItemBeforeEventArgs(_panelItem)
        DoBeforeAddPanelItem(_beforeArgs)
        If Not _beforeArgs.Cancel Then
            AddPanel(_panelItem, DisplayIndex)
            DoAfterAddPanelItem(_beforeArgs)
            Context.FoldingPanel.AddChangeControl(Control)
        End If
        Return _panelItem
    End Function


    Public Sub AddPanel(Text As String, Panel As FoldingPanelItem)
        AddPanel(Text, Panel, -1)
    End Sub

    ''' <summary>
    ''' Fills an existing item with the context and header text, then adds it with no before or
    ''' after events.
    ''' </summary>
    Public Sub AddPanel(Text As String, Panel As FoldingPanelItem, DisplayIndex As Integer)
        Panel.Fill(Context, Text)
        AddPanel(Panel, DisplayIndex)
    End Sub

    ''' <summary>
    ''' Lowest-level add. It raises no events, so cancellation has to happen in the callers.
    ''' </summary>
    Public Sub AddPanel(Panel As FoldingPanelItem, DisplayIndex As Integer)
        ' List.Insert throws if DisplayIndex is larger than Count.
        If DisplayIndex < 0 Then
            MyBase.Add(Panel)
        Else
            MyBase.Insert(DisplayIndex, Panel)
        End If
        AddHandler Panel.BeforeExpandChange, AddressOf manPanel_BeforeExpandChange
        AddHandler Panel.AfterExpandChange, AddressOf manPanel_AfterExpandChange
        AddHandler Panel.AfterGotFocus, AddressOf PanelItem_AfterGotFocus
        AddHandler Panel.AfterLostFocus, AddressOf PanelItem_AfterLostFocus

        ' Items already parented to the host keep their width and parent; others are sized and
        ' added here.
        If Panel.Parent Is Nothing OrElse Not Panel.Parent Is ParentControl Then
            ' Width precedence: a positive PreferedWidht wins; otherwise a PanelWidth of zero or
            ' less makes the item anchored at full host width (kept in step by the Resize
            ' handler); otherwise the fixed PanelWidth is used.
            If PreferedWidht > 0 Then
                Panel.Width = PreferedWidht
            ElseIf Context.FoldingPanel.PanelWidth <= 0 Then
                Panel.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
                Panel.Width = Context.FoldingPanel.Width
                Panel.IsAnchored = True
            Else
                Panel.Width = Context.FoldingPanel.PanelWidth
            End If

            ParentControl.Controls.Add(Panel)

        End If
        ' Positions the new item relative to the visible items before it and grows the host's
        ' height to fit.
        SetNewLocations(Panel)
        If Panel.HasManagedControl Then
            Context.FoldingPanel.AddChangeControl(Panel.ManagedControl)
        End If
    End Sub

    ''' <summary>
    ''' Remove Panel Item
    ''' </summary>
    Public Function RemovePanel(FoldingPanel As FoldingPanelItem) As Boolean
        ' Returns False both for an item not in the list and for a removal cancelled by a
        ' BeforeRemovePanelItem handler.
        If Contains(FoldingPanel) Then
            Dim _beforeArgs = New FoldingPanelItemBeforeEventArgs(FoldingPanel)
            DoBeforeRemovePanelItem(_beforeArgs)
            If Not _beforeArgs.Cancel Then

                ' The item is shut down before it leaves the list, and the remaining items are
                ' then restacked from the first one.
                FoldingPanel.Quit()
                Remove(FoldingPanel)
                ' Both passes run because SetNewLocations fixes the first item at Top 0 and the
                ' host height, while SetLocations restacks all the items after it.
                If Count > 0 Then
                    Dim _firstPanelItem = Me.Item(0)
                    SetNewLocations(_firstPanelItem)
                    SetLocations(_firstPanelItem)
                End If
                DoAfterRemovePanelItem(_beforeArgs)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Remove Panel due to ManagedControl
    ''' </summary>
    Public Function RemovePanel(ManagedControl As System.Windows.Forms.Control) As Boolean
        ' Finds the item through the managed-control indexer; an unknown control gives False
        ' without raising any event.
        Dim _panel = Me.Item(ManagedControl)
        If Not _panel Is Nothing Then
            Return RemovePanel(_panel)
        Else
            Return False
        End If
    End Function

    <DebuggerStepThrough()> _
    Private Sub FoldingPanel_Resize(sender As Object, e As EventArgs) Handles FoldingPanel.Resize
        For Each _panelItem As FoldingPanelItem In Me
            ' Only anchored items follow the host's width, and widths under 20 are ignored, which
            ' keeps items from shrinking to nothing while the host is collapsed or being created.
            If _panelItem.IsAnchored AndAlso FoldingPanel.Width >= 20 Then
                _panelItem.Width = FoldingPanel.Width
            End If
        Next
    End Sub

#End Region


#Region " Events "


#Region " Control - AddPanelItem"

    Public Delegate Sub BeforeAddPanelItemEventHandler(sender As Object, e As FoldingPanelItemBeforeEventArgs)

    ''' <summary>
    ''' Handler exceptions are caught here and passed to cc.Do.Msg with the event name, so a failing
    ''' handler doesn't stop the add. Handlers may set Cancel on the args.
    ''' </summary>
    Public Sub DoBeforeAddPanelItem(e As FoldingPanelItemBeforeEventArgs)
        Try
            RaiseEvent BeforeAddPanelItem(Me, e)
        Catch ex As Exception
            cc.Do.Msg("FoldingPanel.BeforeAddPanelItem", ex)
        End Try
    End Sub

    Public Delegate Sub AfterAddPanelItemEventHandler(sender As Object, e As FoldingPanelItemEventArgs)

    ''' <summary>
    ''' Receives the same args object as the before-event, so a handler sees the item that was just
    ''' inserted.
    ''' </summary>
    Public Sub DoAfterAddPanelItem(e As FoldingPanelItemEventArgs)
        Try
            RaiseEvent AfterAddPanelItem(Me, e)
        Catch ex As Exception
            cc.Do.Msg("FoldingPanel.AfterAddPanelItem", ex)
        End Try
    End Sub


    Public Event BeforeAddPanelItem As BeforeAddPanelItemEventHandler

    Public Event AfterAddPanelItem As AfterAddPanelItemEventHandler

#End Region


#Region " Control - RemovePanelItem"

    Public Delegate Sub BeforeRemovePanelItemEventHandler(sender As Object, e As FoldingPanelItemBeforeEventArgs)

    ''' <summary>
    ''' Handlers may set Cancel to keep the item in the list; exceptions are caught and passed to
    ''' cc.Do.Msg.
    ''' </summary>
    Public Sub DoBeforeRemovePanelItem(e As FoldingPanelItemBeforeEventArgs)
        Try
            RaiseEvent BeforeRemovePanelItem(Me, e)
        Catch ex As Exception
            cc.Do.Msg("FoldingPanel.BeforeRemovePanelItem", ex)
        End Try
    End Sub

    Public Delegate Sub AfterRemovePanelItemEventHandler(sender As Object, e As FoldingPanelItemEventArgs)

    Public Sub DoAfterRemovePanelItem(e As FoldingPanelItemEventArgs)
        Try
            RaiseEvent AfterRemovePanelItem(Me, e)
        Catch ex As Exception
            cc.Do.Msg("FoldingPanel.AfterRemovePanelItem", ex)
        End Try
    End Sub


    Public Event BeforeRemovePanelItem As BeforeRemovePanelItemEventHandler

    Public Event AfterRemovePanelItem As AfterRemovePanelItemEventHandler


#End Region


#Region " Control - get/lost focus"


    Private mFocusedPanelItem As FoldingPanelItem
    ''' <summary>
    ''' The item is remembered after subscribers run, so FocusedPanelItem still returns the earlier
    ''' item while the event is being handled.
    ''' </summary>
    Private Sub PanelItem_AfterGotFocus(sender As Object, e As FoldingPanelItemEventArgs)
        DoAfterPanelGotFocus(e)
        mFocusedPanelItem = e.FoldingPanelItem
    End Sub

    ''' <summary>
    ''' Losing focus doesn't clear FocusedPanelItem; it keeps the last item that got focus.
    ''' </summary>
    Private Sub PanelItem_AfterLostFocus(sender As Object, e As FoldingPanelItemEventArgs)
        DoAfterPanelLostFocus(e)
    End Sub


    Public ReadOnly Property FocusedPanelItem As FoldingPanelItem
        Get
            Return mFocusedPanelItem
        End Get
    End Property

    Public Sub DoAfterPanelGotFocus(Args As FoldingPanelItemEventArgs)
        Try
            RaiseEvent AfterPanelGotFocus(Me, Args)
        Catch ex As Exception
            cc.Do.Msg("FoldingPanel.AfterPanelGotFocus", ex)
        End Try
    End Sub

    Public Sub DoAfterPanelLostFocus(Args As FoldingPanelItemEventArgs)
        Try
            RaiseEvent AfterPanelLostFocus(Me, Args)
        Catch ex As Exception
            cc.Do.Msg("FoldingPanel.AfterPanelLostFocus", ex)
        End Try
    End Sub


    Public Event AfterPanelGotFocus As AfterPanelGotFocusEventHandler
    Public Delegate Sub AfterPanelGotFocusEventHandler(sender As Object, e As FoldingPanelItemEventArgs)

    Public Event AfterPanelLostFocus As AfterPanelLostFocusEventHandler
    Public Delegate Sub AfterPanelLostFocusEventHandler(sender As Object, e As FoldingPanelItemEventArgs)


#End Region


    ''' <summary>
    ''' Each assignment may fire the item's expand events, so in only-one-expanded mode the handler
    ''' below collapses the others again as the loop goes on.
    ''' </summary>
    Public Sub ExpandAll()
        For Each _panelItem As FoldingPanelItem In Me
            _panelItem.IsExpanded = True
        Next
    End Sub

    Public Sub CollapseAll()
        For Each _panelItem As FoldingPanelItem In Me
            _panelItem.IsExpanded = False
        Next
    End Sub

    ''' <summary>
    ''' Skips the layout while ControlMaster reports the host's layout as suspended or the host has
    ''' no parent form yet, so sizes aren't computed before the control is shown.
    ''' </summary>
    Public Sub RecalcSize()
        If Count > 0 Then
            If My.ControlMaster.IsLayoutSuspendedOn(Context.FoldingPanel) OrElse Nothing Is My.ControlMaster.ParentFormOf(Context.FoldingPanel) Then
                Exit Sub
            End If
            SetLocations(Item(0))
        End If
    End Sub

    ''' <summary>
    ''' Internal variant that checks only the FoldingPanel's own suspension flag.
    ''' </summary>
    Friend Sub RecalcSizeIntern()
        If Context.FoldingPanel.IsLayoutSuspended Then Exit Sub
        If Count > 0 Then
            SetLocations(Item(0))
        End If
    End Sub

#Region " OnLocation "

    ''' <summary>
    ''' Re-entrancy guard shared by SetLocations and SetNewLocations: moving items can raise events
    ''' that call back into a layout pass, and while the flag is set those nested calls return at
    ''' once.
    ''' </summary>
    Friend OnLocation As Boolean

#End Region


#Region "  Open Panel Item "

    ''' <summary>
    ''' softly check LayoutMaster for stored state
    ''' </summary>
    Private LayoutKey As LayoutKey

    Private Sub manPanel_BeforeExpandChange(sender As Object, e As FoldingPanelItemBeforeEventArgs)
        RaiseEvent BeforeExpandChange(sender, e)
    End Sub

    ''' <summary>
    ''' In only-one-expanded mode, expanding an item collapses every other expanded item before the
    ''' stack is recalculated from the changed item downward.
    ''' </summary>
    Private Sub manPanel_AfterExpandChange(sender As Object, e As FoldingPanelItemEventArgs)
        If Context.IsOnlyOneExpanded AndAlso e.FoldingPanelItem.IsExpanded Then
            CloseTheOther(e.FoldingPanelItem)
        End If
        If Not Context.FoldingPanel.IsLayoutSuspended Then SetLocations(e.FoldingPanelItem)
        RaiseEvent AfterExpandChange(sender, e)
    End Sub

    Private Sub CloseTheOther(OpenFoldingPanelItem As FoldingPanelItem)
        For Each _panelItem As FoldingPanelItem In Me
            If _panelItem IsNot OpenFoldingPanelItem AndAlso _panelItem.IsExpanded Then
                _panelItem.Collapse()
            End If
        Next
    End Sub

    Public Event BeforeExpandChange As BeforeExpandChangeEventHandler
    Public Delegate Sub BeforeExpandChangeEventHandler(sender As Object, e As FoldingPanelItemBeforeEventArgs)


    Public Event AfterExpandChange As AfterExpandChangeEventHandler
    Public Delegate Sub AfterExpandChangeEventHandler(sender As Object, e As FoldingPanelItemEventArgs)


#End Region

    ''' <summary>
    ''' Restacks the visible items from the given item downward. Items above it keep their Top, and
    ''' the given item's own Top is kept while its managed control is moved under it. Example: the
    ''' given item's GetBottom is 150, so the next visible item goes to Top 152 (plus
    ''' HostedControlDistance 2), its control to its Bottom + 1, and the running bottom becomes that
    ''' item's GetBottom.
    ''' </summary>
    Private Sub SetLocations(FoldingPanelItem As FoldingPanelItem)
        If OnLocation Then Exit Sub
        OnLocation = True
        Dim _setFollower As Boolean
        Dim _bottomIsMyBottom As Integer = FoldingPanelItem.GetBottom
        ParentControl.SuspendLayout()
        For Each _panelItem As FoldingPanelItem In Me
            If _panelItem.Visible Then
                If _panelItem Is FoldingPanelItem Then
                    _setFollower = True
                    If _panelItem.HasManagedControl Then _panelItem.ManagedControl.Top = _panelItem.Bottom + PanelDistance
                ElseIf _setFollower Then
                    _panelItem.Top = _bottomIsMyBottom + HostedControlDistance
                    If _panelItem.HasManagedControl Then _panelItem.ManagedControl.Top = _panelItem.Bottom + PanelDistance
                    _bottomIsMyBottom = _panelItem.GetBottom
                End If
                ' Expanded hosted controls fill the host width minus their own Left and a 20 pixel
                ' margin; a host width of 300 with Left 10 gives 270.
                If _panelItem.HasManagedControl AndAlso _panelItem.IsExpanded Then
                    _panelItem.ManagedControl.Width = Context.FoldingPanel.Width - _panelItem.ManagedControl.Left - 20
                End If
                If _panelItem.IsAnchored Then _panelItem.Width = Context.FoldingPanel.Width - _panelItem.Left
            End If
        Next

        ParentControl.ResumeLayout()

        ' With more than one item the first is forced visible; with one item or none, visibility
        ' is left as it is.
        If Count = 1 AndAlso Me.Item(0).HasManagedControl Then
        ElseIf Count > 1 Then
            Me.Item(0).Visible = True
        End If

        ' Stores the given item's expanded state under its name, so a later SetLayout with the
        ' same key can restore it.
        If Not LayoutKey Is Nothing Then cc.My.LayoutMaster.BooleanValue(LayoutKey.IdOf(FoldingPanelItem.Name)) = FoldingPanelItem.IsExpanded
        Context.FoldingPanel.AdjustScrollbars()
        OnLocation = False
    End Sub

    ''' <summary>
    ''' Positions only the given item. It walks the list until it reaches that item, tracks the
    ''' GetBottom of the last visible item before it, and places the item below that, or at Top 0
    ''' when it is first.
    ''' </summary>
    Private Sub SetNewLocations(FoldingPanelItem As FoldingPanelItem)
        If Context.FoldingPanel.IsLayoutSuspended Then Exit Sub
        If OnLocation Then Exit Sub
        OnLocation = True
        Dim _setFollower As Boolean
        Dim _bottomIsMyBottom As Integer
        ' The first panel is placed at Top 0. Any other panel is placed below the visible panel
        ' before it.
        If Count > 0 AndAlso FoldingPanelItem Is Me.Item(0) Then
            ' For the first item the running bottom starts at 0, so a hidden first item still
            ' leaves the host sized from its own GetBottom.
            _bottomIsMyBottom = 0
        Else
            _bottomIsMyBottom = FoldingPanelItem.GetBottom
        End If
        ParentControl.SuspendLayout()
        For Each _panelItem As FoldingPanelItem In Me
            If _panelItem Is FoldingPanelItem Then
                If _panelItem.Visible Then
                    _setFollower = True
                    If IndexOf(_panelItem) = 0 Then
                        _panelItem.Top = 0
                    Else
                        _panelItem.Top = _bottomIsMyBottom + HostedControlDistance
                    End If
                    If _panelItem.HasManagedControl Then _panelItem.ManagedControl.Top = _panelItem.Bottom + PanelDistance
                    _bottomIsMyBottom = _panelItem.GetBottom
                    Exit For
                Else
                    _bottomIsMyBottom = _panelItem.GetBottom
                    Exit For
                End If
            ElseIf _panelItem.Visible Then
                _bottomIsMyBottom = _panelItem.GetBottom
            End If
        Next
        ' When the given panel is hidden, the height is taken from that panel's GetBottom.
        ParentControl.Height = Context.FoldingPanel.Top + _bottomIsMyBottom + 20
        ParentControl.ResumeLayout()
        If Not LayoutKey Is Nothing Then cc.My.LayoutMaster.BooleanValue(LayoutKey.IdOf(FoldingPanelItem.Name)) = FoldingPanelItem.IsExpanded
        OnLocation = False
    End Sub

    ''' <summary>
    ''' Does nothing when any visible item is already expanded; otherwise expands the first visible
    ''' item. With A hidden, B and C visible and collapsed, only B is expanded.
    ''' </summary>
    Public Sub AutoExpand()
        For Each panelItem As FoldingPanelItem In Me
            If panelItem.Visible AndAlso panelItem.IsExpanded Then
                Exit Sub
            End If
        Next
        For Each panelItem As FoldingPanelItem In Me
            If panelItem.Visible Then
                panelItem.Expand()
                Exit For
            End If
        Next
    End Sub

    Public Sub SetLayout()
        SetLayout(String.Empty)
    End Sub

    Public Sub SetLayout(LayoutId As String)
        SetLayout(LayoutId, Nothing)
    End Sub

    ''' <summary>
    ''' Restores each item's expanded state from LayoutMaster under the current layout key, expands
    ''' DefaultPanel only when no item was restored as expanded, and finally applies AutoExpand when
    ''' the context asks for it.
    ''' </summary>
    Public Sub SetLayout(LayoutId As String, DefaultPanel As FoldingPanelItem)
        If LayoutId > String.Empty Then
            LayoutKey = New LayoutKey(LayoutId)
        End If
        LayoutKey = LayoutKey
        Dim _found As Boolean
        If Count = 0 Then
        ElseIf Not LayoutKey Is Nothing Then
            ' restore expanded state
            For Each _panelItem As FoldingPanelItem In Me
                _panelItem.IsExpanded = cc.My.LayoutMaster.BooleanValue(LayoutKey.IdOf(_panelItem.Name))
                ' Tracks whether any item came back expanded, so the default panel doesn't open a
                ' second item.
                _found = _found OrElse _panelItem.IsExpanded
            Next
        End If
        If Count = 0 Then
        Else
            Dim _firstPanel = Me(0)
            Dim _beforeArgs As New FoldingPanelItemBeforeEventArgs(_firstPanel)
            ' Passes the first item through its own DoAfterExpandChange, so that the restored
            ' states lead to a layout pass starting at the top of the list.
            _firstPanel.DoAfterExpandChange(_beforeArgs)
            If Not _found AndAlso (Not DefaultPanel Is Nothing) Then DefaultPanel.IsExpanded = True
        End If
        If Context.IsAutoExpand Then
            AutoExpand()
        End If
    End Sub

    ''' <summary>
    ''' release any relationship to resources
    ''' </summary>
    Public Sub Quit()
        ' After this call the collection is empty and has no context, so layout methods that read
        ' Context must not be called again.
        Context = Nothing
        mFocusedPanelItem = Nothing
        For Each _panelItem As FoldingPanelItem In Me
            _panelItem.Quit()
        Next
        Me.Clear()
    End Sub

#End Region

End Class

End Namespace
