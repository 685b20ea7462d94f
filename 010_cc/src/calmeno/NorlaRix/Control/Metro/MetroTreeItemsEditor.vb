' A touch-oriented tree browser and editor that wraps a MetroTreeItemsContainer with a toolbar of
' navigation, edit and choose buttons and an optional path navigator. Data goes in through SetData
' or TreeItems and is held by the container; this control forwards selection, level and click
' events from the container under its own name and turns button clicks into cancelable
' Before/After event pairs for the host to handle. When used as an on-screen selector through
' Fill(MetroKeyboardArgs), the selected item's text is written into the linked TextBox. Visibility
' and enable state of the buttons are recomputed by EnableButtons after every selection,
' navigation or edit.
Option Strict On
Imports DevComponents
Imports DevComponents.DotNetBar.Metro
Imports cc.NorlaRix.Build
Imports cc.NorlaRix

Namespace cc.NorlaRix.Control.Metro
''' <summary>
''' Host control that the keyboard selector framework drives through IMetroSelectorControl; the
''' buttons, Bar1, PathNavigator1, NavigatorContainer1 and ItemsContainer are designer-created child
''' controls.
''' </summary>
Public Class MetroTreeItemsEditor
    Implements IMetroSelectorControl
#Region "fill"
    ''' <summary>
    ''' Localises the button texts, places the path navigator, then fills the container before the
    ''' navigator, because the navigator is bound to the already filled container; EnableButtons
    ''' runs last so the buttons match the initial position.
    ''' </summary>
    Public Sub Fill()
        bUp.Tooltip = [To].Language("zurück", "indietro", "up")
        bBegin.Tooltip = [To].Language("zum Anfang", "all'inizio", "to the top")
        bLeft.Tooltip = [To].Language("nach links", "a sinistra", "to the left")
        bRight.Tooltip = [To].Language("nach rechts", "a destra", "to the right")
        bEnd.Tooltip = [To].Language("zum Ende", "alla fine", "to the end")
        bEnter.Tooltip = [To].Language("Eingabe", "Invio", "Enter")
        bNew.Tooltip = [To].Language("Neuer Eintrag", "Nuova voce", "New entry")
        bNew.Text = [To].Language("Neuer Eintrag", "Nuova voce", "New entry")
        bNewSubItem.Tooltip = [To].Language("Neues Unterelement anhängen", "Appendere nuova sottovoce", "Append new child")
        bNewSubItem.Text = [To].Language("Unterelement", "Sottovoce", "Append child")
        bEdit.Tooltip = [To].Language("Ausgewählten Eintrag bearbeiten", "Elabora elemento selezionato", "Edit the selected Entry")
        bChoose.Tooltip = [To].Language("Eintrag auswählen", "Seleziona elemento", "Choose the Entry")
        bDelete.Tooltip = [To].Language("Ausgewählten Eintrag löschen", "Cancella elemento selezionato", "Delete the selected Entry")
        bClose.Tooltip = [To].Language("Seite schließen", "Chiudi la pagina", "Close the panel")
        ' With the navigator on the toolbar it is undocked and starts at width 0 inside
        ' NavigatorContainer1; PathNavigator1_SizeChanged then grows the container to the
        ' navigator's real width.
        If IsNaviOnToolbar Then
            PathNavigator1.Dock = dock.None
            NavigatorContainer1.Control = PathNavigator1
            PathNavigator1.Width = 0
            Bar1.RecalcSize()
        Else
            ' Without a toolbar-hosted navigator the up button is hidden too, so going up a level
            ' is left to the navigator itself.
            NavigatorContainer1.Visible = False
            bUp.Visible = False
        End If
        If IsMultiLevel = False Then bUp.Visible = False
        ItemsContainer.Fill(Me)
        PathNavigator1.Fill(ItemsContainer)
        EnableButtons()
    End Sub
#End Region
#Region "Keyboard"
    ''' <summary>
    ''' Kept for later use: bClose_Click returns focus to its Control and AfterUserSelectItem moves
    ''' focus to its NextFocusControl; stays Nothing when the editor is not used as a keyboard
    ''' selector.
    ''' </summary>
    Protected KeyboardArgs As MetroKeyboardArgs
    ''' <summary>
    ''' Entry point when the editor is shown as a selector for a text box; it registers itself as
    ''' the keyboard, takes toolbar visibility from the arguments and then runs the normal Fill.
    ''' </summary>
    Public Sub Fill(Args As MetroKeyboardArgs) Implements IMetroSelectorControl.Fill
        KeyboardArgs = Args
        args.Keyboard = Me
        ' The control starts hidden unless the caller asks to keep it shown; the VisibleChanged
        ' handler may still force it back while IsDoNotHide is set.
        If Not args.IsDoNotHideKeyboard Then Visible = False
        IsShowToolbar = args.IsToolbarVisible
        IsShowPathNavigator = args.IsToolbarVisible
        Fill()
        bEnter.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Center
        ' An editable selector must keep its toolbar so that new, edit and delete stay reachable;
        ' only the navigation and close buttons are dropped and the toolbar is shown again.
        If IsEditable AndAlso IsShowToolbar = False Then
            bUp.Visible = False
            bBegin.Visible = False
            bLeft.Visible = False
            bRight.Visible = False
            bEnd.Visible = False
            bClose.Visible = False
            IsShowToolbar = True
        End If
        ' AndAlso binds tighter than OrElse, so this reads as Args.IsEnterKey OrElse (IsEditable
        ' AndAlso IsMultiLevel); it runs after Fill so it overrides whatever the IsEditable and
        ' IsMultiLevel setters left on bEnter.
        IsEnterKey = Args.IsEnterKey OrElse IsEditable AndAlso IsMultiLevel
        ' In an editable multi-level tree the enter button becomes "open sub items" with a
        ' matching image, which is how DoEnterKey uses it.
        If IsEnterKey AndAlso IsEditable AndAlso IsMultiLevel Then
            bEnter.Tooltip = [To].Language("Öffnet die Elemente des markierten Eintrags", "Apre i sottoelementi dell'elemento selezionato", "Open the subitems of the selected item")
            bEnter.Image = Global.My.Resources.Resources.arrow_curve_right32si
        End If

        ' Assigned last; until a text box is set, AfterSelectItem skips writing the selected
        ' item's text.
        TextBox = args.TextBox
    End Sub
    ''' <summary>
    ''' Target of the selected item's text in ItemsContainer_AfterSelectItem.
    ''' </summary>
    Private WithEvents TextBox As TextBox
#End Region

    ''' <summary>
    ''' Drops the tree reference held by the container before clearing the shown items.
    ''' </summary>
    Public Sub Clear()
        TreeItems = Nothing
        ItemsContainer.Clear()
    End Sub
    Public Sub ClearSelection()
        ItemsContainer.ClearSelection()

    End Sub
    Public Sub ResetData()
        ItemsContainer.ResetData()
    End Sub
    Public Sub ResetData(KeepSelection As Boolean)
        ItemsContainer.ResetData(KeepSelection)
    End Sub
    ''' <summary>
    ''' Clears first so the previous tree and its items are gone before the new tree is handed to
    ''' the container.
    ''' </summary>
    Public Sub SetData(TreeItems As ITreeItems)
        Clear()
        ItemsContainer.SetData(TreeItems)
        EnableButtons()
    End Sub
    ''' <summary>
    ''' Wraps one item in a new TreeItems built around it and adds only its direct sub items, so the
    ''' editor opens one level below that item; deeper levels stay reachable through those sub
    ''' items.
    ''' </summary>
    Public Sub SetData(TreeItem As ITreeItem)
        Dim Items As New TreeItems(TreeItem)
        For Each Item As ITreeItem In TreeItem.SubItems
            Items.Add(Item)
        Next
        SetData(Items)
    End Sub

    ''' <summary>
    ''' Lets the container shut down before this control is disposed.
    ''' </summary>
    Public Sub Quit()
        ItemsContainer.Quit()
        MyBase.Dispose()
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Property TreeItems As ITreeItems
        Get
            Return ItemsContainer.TreeItems
        End Get
        Set(value As ITreeItems)
            ItemsContainer.TreeItems = value
        End Set
    End Property
    Public ReadOnly Property SelectedLevel As Integer
        Get
            Return ItemsContainer.SelectedLevel
        End Get
    End Property
    Public ReadOnly Property HasSelectedItem As Boolean
        Get
            Return ItemsContainer.HasSelectedItem
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Property SelectedItem As MetroTreeItemsEditorItem
        Get
            Return ItemsContainer.SelectedItem
        End Get
        Set(value As MetroTreeItemsEditorItem)
            ItemsContainer.SelectedItem = value
        End Set
    End Property
    ''' <summary>
    ''' Not read or written by any member here; SelectedItem goes straight to the container.
    ''' </summary>
    Private mSelectedItem As MetroTreeItemsEditorItem
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Property SelectedValue As Object Implements IMetroSelectorControl.SelectedValue
        Get
            Return ItemsContainer.SelectedTreeItem
        End Get
        Set(value As Object)
            ' Any other type is ignored, and so is Nothing, because TypeOf on Nothing is False for
            ' both tests; the selection stays as it was.
            If TypeOf value Is ITreeItem Then
                ItemsContainer.SelectedTreeItem = TryCast(value, ITreeItem)
            ElseIf TypeOf value Is String Then
                ItemsContainer.SelectedName = CStr(value)
            End If
        End Set
    End Property
    Public Property SelectedName As String
        Get
            Return ItemsContainer.SelectedName
        End Get
        Set(value As String)
            ItemsContainer.SelectedName = value
        End Set
    End Property
    ''' <summary>
    ''' Add, update and remove all end in hAfterEdit so the tiles are repainted and the button
    ''' states follow the changed item set.
    ''' </summary>
    Public Sub AddTreeItem(TreeItem As ITreeItem)
        ItemsContainer.AddTreeItem(TreeItem)
        hAfterEdit()
    End Sub
    Public Sub UpdateTreeItem(TreeItem As ITreeItem)
        ItemsContainer.UpdateTreeItem(TreeItem)
        hAfterEdit()
    End Sub
    Public Sub RemoveTreeItem(TreeItem As ITreeItem)
        ItemsContainer.RemoveTreeItem(TreeItem)
        hAfterEdit()
    End Sub
    ''' <summary>
    ''' Refresh repaints at once and Invalidate queues a further paint; EnableButtons then reflects
    ''' a selection that the edit may have removed.
    ''' </summary>
    Private Sub hAfterEdit()
        Me.Refresh()
        Me.Invalidate()
        EnableButtons()
    End Sub

#Region "Settings"
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsEditable As Boolean
        Get
            Return mIsEditable
        End Get
        Set(value As Boolean)
            ' Setting this also recomputes IsEnterKey from IsEditable and IsMultiLevel,
            ' overwriting a value set on IsEnterKey earlier; IsMultiLevel's setter does the same,
            ' so the final value is the conjunction whatever order the two are set in.
            mIsEditable = value
            bNew.Visible = value
            bNewSubItem.Visible = If(value AndAlso IsMultiLevel, False, False)
            IsEnterKey = value AndAlso IsMultiLevel
            bEdit.Visible = value
            bDelete.Visible = value
        End Set
    End Property
    Private mIsEditable As Boolean
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsChooseMode As Boolean
        Get
            Return mIsChooseMode
        End Get
        Set(value As Boolean)
            ' Only shows or hides the choose button; EnableButtons updates its Enabled state only
            ' while this is True.
            mIsChooseMode = value
            bChoose.Visible = value
        End Set
    End Property
    Private mIsChooseMode As Boolean
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsMultiLevel As Boolean
        Get
            Return mIsMultiLevel
        End Get
        Set(value As Boolean)
            ' The container gets the same flag so it can offer navigation into sub levels.
            mIsMultiLevel = value
            bNewSubItem.Visible = If(value AndAlso IsEditable, False, False)
            IsEnterKey = value AndAlso IsEditable
            ItemsContainer.IsMultiLevel = value
        End Set
    End Property
    Private mIsMultiLevel As Boolean
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsNavigationKeys As Boolean
        Get
            Return mIsNavigationKeys
        End Get
        Set(value As Boolean)
            ' The four horizontal navigation buttons are shown or hidden together; the field
            ' starts as True but the buttons are only touched when this setter runs.
            mIsNavigationKeys = value
            bBegin.Visible = value
            bLeft.Visible = value
            bRight.Visible = value
            bEnd.Visible = value
        End Set
    End Property
    Private mIsNavigationKeys As Boolean = True
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsEnterKey As Boolean
        Get
            Return mIsEnterKey
        End Get
        Set(value As Boolean)
            ' Shows or hides the enter button; EnableButtons touches its Enabled state only while
            ' this is True.
            mIsEnterKey = value
            bEnter.Visible = value
        End Set
    End Property
    Private mIsEnterKey As Boolean

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property DefaultTileColor As eMetroTileColor
        Get
            Return mDefaultTileColor
        End Get
        Set(value As eMetroTileColor)
            ' Stored here and passed on to the container, which paints the unselected tiles.
            mDefaultTileColor = value
            ItemsContainer.DefaultTileColor = value
        End Set
    End Property
    Private mDefaultTileColor As eMetroTileColor
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property SelectedTileColor As eMetroTileColor
        Get
            Return mSelectedTileColor
        End Get
        Set(value As eMetroTileColor)
            mSelectedTileColor = value
            ItemsContainer.SelectedTileColor = value
        End Set
    End Property
    Private mSelectedTileColor As eMetroTileColor = eMetroTileColor.Default


    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsShowToolbar As Boolean
        Get
            Return mIsShowToolbar
        End Get
        Set(value As Boolean)
            ' Hiding Bar1 also hides the path navigator when it is hosted on the toolbar.
            mIsShowToolbar = value
            Bar1.Visible = value
        End Set
    End Property
    Private mIsShowToolbar As Boolean = True
    ''' <summary>
    ''' Exposes Bar1; the size handler of the path navigator changes its height.
    ''' </summary>
    Public ReadOnly Property Toobar As DotNetBar.Bar
        Get
            Return bar1
        End Get
    End Property
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsShowPathNavigator As Boolean
        Get
            Return mIsShowPathNavigator
        End Get
        Set(value As Boolean)
            ' With the navigator on the toolbar, PathNavigator1_VisibleChanged makes its host
            ' container follow this value.
            mIsShowPathNavigator = value
            PathNavigator1.Visible = value
        End Set
    End Property
    Private mIsShowPathNavigator As Boolean = True
    Public ReadOnly Property PathNavigator As MetroPathNavigator
        Get
            Return PathNavigator1
        End Get
    End Property
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property IsAlternateColors As Boolean
        Get
            Return mIsAlternateColors
        End Get
        Set(value As Boolean)
            ' Passed to the container first and then stored, so the container is already updated
            ' when the getter returns the new value.
            ItemsContainer.IsAlternateColors = value
            mIsAlternateColors = value
        End Set
    End Property
    Private mIsAlternateColors As Boolean
    Public ReadOnly Property TreeItemsContainer As MetroTreeItemsContainer
        Get
            Return ItemsContainer
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")>
    Public Property ImageSize As cc.NorlaRix.Build.ImageSizes
        Get
            Return mImageSize
        End Get
        Set(value As cc.NorlaRix.Build.ImageSizes)
            ' Stored and forwarded to the container, which sizes the tile images.
            mImageSize = value
            ItemsContainer.ImageSize = value
        End Set
    End Property
    Private mImageSize As cc.NorlaRix.Build.ImageSizes
#End Region

#Region "Events"
#Region "SelectionChange"
    ''' <summary>
    ''' The container events are re-raised with this control as sender, so subscribers only see the
    ''' editor; the same event args object is passed through, so a Cancel set by a subscriber
    ''' reaches the container.
    ''' </summary>
    Private Sub ItemsContainer_BeforeSelectItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs) Handles ItemsContainer.BeforeSelectItem
        RaiseEvent BeforeSelectItem(Me, e)
    End Sub
    ''' <summary>
    ''' Before the public AfterSelectItem, the selected item's text is copied into the linked text
    ''' box; a subscriber can cancel that copy through BeforeSetKeyboardText.
    ''' </summary>
    Private Sub ItemsContainer_AfterSelectItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs) Handles ItemsContainer.AfterSelectItem
        If TextBox IsNot Nothing Then
            Try
                Dim Args As New MetroTreeItemsEditorItemBeforeEventArgs(e.Item)
                RaiseEvent BeforeSetKeyboardText(Me, Args)
                ' Cancel skips the text update and AfterSetKeyboardText, but AfterSelectItem and
                ' EnableButtons below still run.
                If Args.Cancel Then Exit Try
                ' No selected item empties the text box; otherwise the caret is placed at the end
                ' of the copied text so typing continues after it.
                If e.Item Is Nothing Then
                    TextBox.Clear()
                Else
                    TextBox.Text = e.Item.TreeItem.Text
                End If
                If TextBox.Text > String.Empty Then
                    TextBox.SelectionStart = TextBox.Text.Length
                End If
                RaiseEvent AfterSetKeyboardText(Me, Args)

            Catch ex As Exception
                ' Errors while writing the text are reported and swallowed, so selection handling
                ' goes on.
                [Do].Msg("MetroTreeItemsEditor.SetKEyboardText", ex)
            End Try
        End If
        RaiseEvent AfterSelectItem(Me, e)
        EnableButtons()
    End Sub
    Public Event BeforeSetKeyboardText(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterSetKeyboardText(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    ''' <summary>
    ''' Time of the last accepted user selection, used to drop repeated selections inside 500 ms.
    ''' </summary>
    Private LastClickTime As Date
    Private Sub ItemsContainer_BeforeUserSelectItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs) Handles ItemsContainer.BeforeUserSelectItem
        RaiseEvent BeforeUserSelectItem(Me, e)
    End Sub
    Private Sub ItemsContainer_AfterUserSelectItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs) Handles ItemsContainer.AfterUserSelectItem
        ' Only an accepted selection updates the timestamp: selections at 0 ms and 300 ms keep
        ' only the first, and one at 600 ms is accepted because it is compared with the 0 ms time;
        ' a dropped selection also skips the public AfterUserSelectItem.
        If LastClickTime.AddMilliseconds(500) > Now Then
            Exit Sub
        Else
            LastClickTime = Now
        End If
        ' When a leaf item, one without sub items, is picked in selector mode, focus moves on to
        ' the next control after a pause of 0.25 while events keep being processed; picking an
        ' item with sub items leaves focus here.
        If KeyboardArgs IsNot Nothing AndAlso KeyboardArgs.NextFocusControl IsNot Nothing Then
            If e.Item IsNot Nothing _
                AndAlso Not e.Item.TreeItem.HasSubItems Then
                [Do].WaitWithEvents(0.25)
                KeyboardArgs.NextFocusControl.Focus()
            End If
        End If
        RaiseEvent AfterUserSelectItem(Me, e)
    End Sub
    Private Sub ItemsContainer_BeforeAddItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs) Handles ItemsContainer.BeforeAddItem
        ' A base colour set through SetBaseColor is applied to each tile as it is added;
        ' eMetroTileColor.Default means keep the tile's own colour.
        If TileColor <> eMetroTileColor.Default Then
            e.Item.TileColor = TileColor
        End If
        RaiseEvent BeforeAddItem(Me, e)
    End Sub
    Private Sub ItemsContainer_AfterAddItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs) Handles ItemsContainer.AfterAddItem
        RaiseEvent AfterAddItem(Me, e)
    End Sub
    Private Sub ItemsContainer_BeforeAddTreeItem(sender As Object, e As TreeItemBeforeEventArgs) Handles ItemsContainer.BeforeAddTreeItem
        RaiseEvent BeforeAddTreeItem(Me, e)
    End Sub
    Private Sub ItemsContainer_AfterAddTreeItem(sender As Object, e As TreeItemBeforeEventArgs) Handles ItemsContainer.AfterAddTreeItem
        RaiseEvent AfterAddTreeItem(Me, e)
    End Sub
    Private Sub ItemsContainer_BeforeAssignTreeItem(sender As Object, e As TreeItemBeforeEventArgs) Handles ItemsContainer.BeforeAssignTreeItem
        RaiseEvent BeforeAssignTreeItem(Me, e)
    End Sub
    Private Sub ItemsContainer_AfterAssignTreeItem(sender As Object, e As TreeItemBeforeEventArgs) Handles ItemsContainer.AfterAssignTreeItem
        RaiseEvent AfterAssignTreeItem(Me, e)
    End Sub
    Private Sub ItemsContainer_BeforeLevelChange(Sender As Object, e As MetroTreeItemsContainerLevelBeforeEventArgs) Handles ItemsContainer.BeforeLevelChange
        RaiseEvent BeforeLevelChange(Me, e)
    End Sub
    Private Sub ItemsContainer_AfterLevelChange(Sender As Object, e As MetroTreeItemsContainerLevelEventArgs) Handles ItemsContainer.AfterLevelChange
        RaiseEvent AfterLevelChange(Me, e)
    End Sub
    ''' <summary>
    ''' A change of the first shown item can change the begin and end state, so the navigation
    ''' buttons are recomputed.
    ''' </summary>
    Private Sub ItemsContainer_AfterTopItemChanged(sender As Object, e As MetroTreeItemsEditorItemEventArgs) Handles ItemsContainer.AfterTopItemChanged
        EnableButtons()
    End Sub
    Private Sub ItemsContainer_BeforeItemClick(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs) Handles ItemsContainer.BeforeItemClick
        RaiseEvent BeforeItemClick(Me, e)
    End Sub
    Private Sub ItemsContainer_AfterItemClick(sender As Object, e As MetroTreeItemsEditorItemEventArgs) Handles ItemsContainer.AfterItemClick
        RaiseEvent AfterItemClick(Me, e)
    End Sub
    ''' <summary>
    ''' Lets a host trigger the same click handling the container performs for a tile.
    ''' </summary>
    Public Sub DoItemClick(Item As MetroTreeItemsEditorItem)
        ItemsContainer.DoItemClick(Item)
    End Sub
    ''' <summary>
    ''' Lets the container or a host raise the public event; exceptions from subscribers are
    ''' reported by [Do].Msg and not passed on to the caller.
    ''' </summary>
    Public Sub DoBeforeUserSelectItem(e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeUserSelectItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeUserSelectItem", ex)
        End Try
    End Sub
    Public Sub DoAfterUserSelectItem(e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterUserSelectItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterUserSelectItem", ex)
        End Try
    End Sub
    Public Event BeforeAddItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterAddItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    Public Event BeforeSelectItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterSelectItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    Public Event BeforeUserSelectItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterUserSelectItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    Public Event BeforeAddTreeItem(sender As Object, e As TreeItemBeforeEventArgs)
    Public Event AfterAddTreeItem(sender As Object, e As TreeItemEventArgs)
    Public Event BeforeAssignTreeItem(sender As Object, e As TreeItemBeforeEventArgs)
    Public Event AfterAssignTreeItem(sender As Object, e As TreeItemEventArgs)
    Public Event BeforeItemClick(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterItemClick(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    Public Event BeforeLevelChange(Sender As Object, e As MetroTreeItemsContainerLevelBeforeEventArgs)
    Public Event AfterLevelChange(Sender As Object, e As MetroTreeItemsContainerLevelEventArgs)

#End Region

    Public ReadOnly Property CloseButton As DotNetBar.ButtonItem
        Get
            Return bClose
        End Get
    End Property
    ''' <summary>
    ''' Up needs a level above the current one; left and right share the enabled state of begin and
    ''' end, so left is disabled exactly when the view is at its start and right when it is at its
    ''' end.
    ''' </summary>
    Private Sub EnableButtons()
        bUp.Enabled = ItemsContainer.SelectedLevel > 0
        bBegin.Enabled = Not ItemsContainer.IsOnBegin
        bLeft.Enabled = bBegin.Enabled
        bEnd.Enabled = Not ItemsContainer.IsOnEnd
        bRight.Enabled = bEnd.Enabled
        ' Edit and delete are only updated while editable; when not editable they keep their last
        ' state but are hidden by the IsEditable setter.
        If IsEditable Then
            bEdit.Enabled = ItemsContainer.HasSelectedItem
            bDelete.Enabled = ItemsContainer.HasSelectedItem
        End If
        If IsChooseMode Then
            bChoose.Enabled = ItemsContainer.HasSelectedItem
        End If
        If IsEnterKey = True Then
            bEnter.Enabled = HasSelectedItem
        End If

    End Sub
    Private Sub bUp_Click(sender As System.Object, e As System.EventArgs) Handles bUp.Click
        ItemsContainer.NavigateUp()
    End Sub
    Private Sub bBegin_Click(sender As System.Object, e As System.EventArgs) Handles bBegin.Click
        ItemsContainer.NavigateBegin()
    End Sub
    Private Sub bLeft_Click(sender As System.Object, e As System.EventArgs) Handles bLeft.Click
        ItemsContainer.NavigateLeft()
    End Sub
    Private Sub bRight_Click(sender As System.Object, e As System.EventArgs) Handles bRight.Click
        ItemsContainer.NavigateRight()
    End Sub
    Private Sub bEnd_Click(sender As System.Object, e As System.EventArgs) Handles bEnd.Click
        ItemsContainer.NavigateEnd()
    End Sub
    Private Sub bEnter_Click(sender As System.Object, e As System.EventArgs) Handles bEnter.Click
        DoEnterKey()
    End Sub
    Public ReadOnly Property EnterButton As DotNetBar.ButtonItem
        Get
            Return bEnter
        End Get
    End Property

    Public ReadOnly Property NewButton As DotNetBar.ButtonItem
        Get
            Return bNew
        End Get
    End Property
    Public ReadOnly Property EditButton As DotNetBar.ButtonItem
        Get
            Return bEdit
        End Get
    End Property
    Public ReadOnly Property ChooseButton As DotNetBar.ButtonItem
        Get
            Return bChoose
        End Get
    End Property
    Public ReadOnly Property DeleteButton As DotNetBar.ButtonItem
        Get
            Return bDelete
        End Get
    End Property
    Private Sub bNew_Click(sender As System.Object, e As System.EventArgs) Handles bNew.Click
        DoNew()
    End Sub
    Private Sub bNewSubItem_Click(sender As System.Object, e As System.EventArgs) Handles bNewSubItem.Click
        DoNewSubItem()
    End Sub
    Private Sub bEdit_Click(sender As System.Object, e As System.EventArgs) Handles bEdit.Click
        DoEdit()
    End Sub
    Private Sub bChoose_Click(sender As System.Object, e As System.EventArgs) Handles bChoose.Click
        DoChoose()
    End Sub
    Private Sub bDelete_Click(sender As System.Object, e As System.EventArgs) Handles bDelete.Click
        DoDelete()
    End Sub
    ''' <summary>
    ''' Every toolbar action follows one pattern: IsDoNotHide keeps the control visible while the
    ''' host handles the events, the Before event can cancel, and the same event args object goes to
    ''' the After event so data set in Before reaches After.
    ''' </summary>
    Public Sub DoNew()
        IsDoNotHide = True
        ' New items are created relative to the container's parent level item, which lets the host
        ' add them to the level being shown.
        Dim New_e As New TreeItemBeforeEventArgs(ItemsContainer.ParentLevelTreeItem)
        DoBeforeNewItem(New_e)
        If Not New_e.Cancel Then DoAfterNewItem(New_e)
        IsDoNotHide = False
    End Sub
    Public Sub DoNewSubItem()
        IsDoNotHide = True
        Dim New_e As New TreeItemBeforeEventArgs(ItemsContainer.ParentLevelTreeItem)
        DoBeforeNewSubItemItem(New_e)
        If Not New_e.Cancel Then DoAfterNewSubItemItem(New_e)
        IsDoNotHide = False
    End Sub

    Public Sub DoEdit()
        IsDoNotHide = True
        ' The args carry the container's selected item, which can be Nothing; the buttons that
        ' lead here are disabled in that case, but direct callers are not guarded.
        Dim New_e As New MetroTreeItemsEditorItemBeforeEventArgs(ItemsContainer.SelectedItem)
        DoBeforeEditItem(New_e)
        If Not New_e.Cancel Then DoAfterEditItem(New_e)
        IsDoNotHide = False
    End Sub
    Public Sub DoChoose()
        IsDoNotHide = True
        Dim New_e As New MetroTreeItemsEditorItemBeforeEventArgs(ItemsContainer.SelectedItem)
        DoBeforeChooseItem(New_e)
        If Not New_e.Cancel Then DoAfterChooseItem(New_e)
        IsDoNotHide = False
    End Sub
    ''' <summary>
    ''' OnKeyEnter is True only for the span of this call and tells code in this assembly that runs
    ''' during it that the enter key started it.
    ''' </summary>
    Public Sub DoEnterKey()
        OnKeyEnter = True
        ' Opening only happens in an editable multi-level tree and with a selected item: an item
        ' with sub items is clicked through the container, any other item makes the container
        ' navigate down; AfterEnterClick is raised in every case.
        If SelectedItem Is Nothing = False Then
            If IsEditable AndAlso IsMultiLevel Then
                If SelectedItem.TreeItem.HasSubItems = True Then
                    ItemsContainer.DoItemClick(SelectedItem)
                Else
                    ItemsContainer.NavigateDown()
                End If
            End If
        End If
        RaiseEvent AfterEnterClick(Me, New EventArgs)
        OnKeyEnter = False
    End Sub
    Public Sub DoDelete()
        IsDoNotHide = True
        Dim New_e As New MetroTreeItemsEditorItemBeforeEventArgs(ItemsContainer.SelectedItem)
        DoBeforeDeleteItem(New_e)
        If Not New_e.Cancel Then DoAfterDeleteItem(New_e)
        IsDoNotHide = False
    End Sub
    ''' <summary>
    ''' Close can be cancelled by a BeforeCloseClick subscriber; otherwise focus goes back to the
    ''' control the selector was opened for before this control hides.
    ''' </summary>
    Private Sub bClose_Click(sender As System.Object, e As System.EventArgs) Handles bClose.Click
        Dim Before As New BeforeEventArgs
        RaiseEvent BeforeCloseClick(Me, Before)
        If Before.Cancel = False Then
            If KeyboardArgs IsNot Nothing Then KeyboardArgs.Control.Focus()
            Visible = False
            RaiseEvent AfterCloseClick(Me, Before)
        End If
    End Sub
    Public Event BeforeCloseClick(sender As Object, e As BeforeEventArgs)
    Public Event AfterCloseClick(sender As Object, e As EventArgs)
    Public Event AfterEnterClick(sender As Object, e As EventArgs)
    Public Event BeforeNewItem(sender As Object, e As TreeItemBeforeEventArgs)
    Public Event AfterNewItem(sender As Object, e As TreeItemEventArgs)
    ''' <summary>
    ''' Raises BeforeNewItem; exceptions from subscribers are reported with this label and
    ''' swallowed, so DoNew still clears IsDoNotHide.
    ''' </summary>
    Public Sub DoBeforeNewItem(e As TreeItemBeforeEventArgs)
        Try
            RaiseEvent BeforeNewItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeNewItem", ex)
        End Try
    End Sub
    ''' <summary>
    ''' AfterNewItem runs only when BeforeNewItem was not cancelled; subscriber exceptions are
    ''' reported and swallowed.
    ''' </summary>
    Public Sub DoAfterNewItem(e As TreeItemEventArgs)
        Try
            RaiseEvent AfterNewItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterNewItem", ex)
        End Try
    End Sub
    Public Event BeforeNewSubItemItem(sender As Object, e As TreeItemBeforeEventArgs)
    Public Event AfterNewSubItemItem(sender As Object, e As TreeItemEventArgs)
    ''' <summary>
    ''' Same guarded raise as the new item pair, used for appending a child to the current parent
    ''' level item.
    ''' </summary>
    Public Sub DoBeforeNewSubItemItem(e As TreeItemBeforeEventArgs)
        Try
            RaiseEvent BeforeNewSubItemItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeNewSubItemItem", ex)
        End Try
    End Sub
    Public Sub DoAfterNewSubItemItem(e As TreeItemEventArgs)
        Try
            RaiseEvent AfterNewSubItemItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterNewSubItemItem", ex)
        End Try
    End Sub
    Public Event BeforeEditItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterEditItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    ''' <summary>
    ''' Guarded raise of BeforeEditItem for the selected item; a Cancel set here stops DoEdit from
    ''' raising AfterEditItem.
    ''' </summary>
    Public Sub DoBeforeEditItem(e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeEditItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeEditItem", ex)
        End Try
    End Sub
    Public Sub DoAfterEditItem(e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterEditItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterEditItem", ex)
        End Try
    End Sub
    Public Event BeforeDeleteItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterDeleteItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    ''' <summary>
    ''' Guarded raise of BeforeDeleteItem; removing the item is left to subscribers, for example
    ''' through RemoveTreeItem.
    ''' </summary>
    Public Sub DoBeforeDeleteItem(e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeDeleteItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeDeleteItem", ex)
        End Try
    End Sub
    Public Sub DoAfterDeleteItem(e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterDeleteItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterDeleteItem", ex)
        End Try
    End Sub
    Public Event BeforeChooseItem(sender As Object, e As MetroTreeItemsEditorItemBeforeEventArgs)
    Public Event AfterChooseItem(sender As Object, e As MetroTreeItemsEditorItemEventArgs)
    ''' <summary>
    ''' Guarded raise of BeforeChooseItem, which DoChoose uses to let the host refuse the selected
    ''' item.
    ''' </summary>
    Public Sub DoBeforeChooseItem(e As MetroTreeItemsEditorItemBeforeEventArgs)
        Try
            RaiseEvent BeforeChooseItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeChooseItem", ex)
        End Try
    End Sub
    Public Sub DoAfterChooseItem(e As MetroTreeItemsEditorItemEventArgs)
        Try
            RaiseEvent AfterChooseItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterChooseItem", ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Tile colour derived from the base colour; stays at its default until SetBaseColor is called
    ''' and affects only tiles added afterwards.
    ''' </summary>
    Private TileColor As eMetroTileColor

    Public ReadOnly Property Control As System.Windows.Forms.Control Implements IMetroSelectorControl.Control
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The toolbar only grows: a navigator 30 high on a toolbar 26 high makes the toolbar 34; the
    ''' host container only widens, never shrinks, and Bar1 is relaid out after each widening.
    ''' </summary>
    Private Sub PathNavigator1_SizeChanged(sender As Object, e As EventArgs) Handles PathNavigator1.SizeChanged
        If PathNavigator1.Height > Toobar.Height Then Toobar.Height = PathNavigator1.Height + 4
        If PathNavigator1.Width > NavigatorContainer1.Size.Width Then
            NavigatorContainer1.Size = PathNavigator1.Size
            Bar1.RecalcSize()
        End If
    End Sub
    ''' <summary>
    ''' Only relevant while the navigator sits on the toolbar; otherwise its host container stays
    ''' hidden as Fill left it.
    ''' </summary>
    Private Sub PathNavigator1_VisibleChanged(sender As Object, e As EventArgs) Handles PathNavigator1.VisibleChanged
        If IsNaviOnToolbar Then
            NavigatorContainer1.Visible = PathNavigator1.Visible
            Bar1.RecalcSize()
        End If
    End Sub
    ''' <summary>
    ''' True by default, so Fill puts the navigator on the toolbar unless a derived class sets this
    ''' to False first.
    ''' </summary>
    Protected IsNaviOnToolbar As Boolean = True
    ''' <summary>
    ''' The given colour is mapped to the nearest tile colour through MetroTileColors and used for
    ''' items added later.
    ''' </summary>
    Public Sub SetBaseColor(Color As Color) Implements IMetroSelectorControl.SetBaseColor
        TileColor = MetroTileColors.GetTileColorOf(Color)
    End Sub

    Friend OnKeyEnter As Boolean
    ''' <summary>
    ''' While True, any attempt to hide the control is undone by the VisibleChanged handler; the Do*
    ''' actions set it around their events.
    ''' </summary>
    Friend IsDoNotHide As Boolean
    ''' <summary>
    ''' Setting Visible inside its own change handler raises VisibleChanged again, but the second
    ''' pass finds the control visible already and changes nothing.
    ''' </summary>
    Private Sub MetroTreeItemsEditor_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If IsDoNotHide Then Visible = True
    End Sub

End Class
End Namespace
