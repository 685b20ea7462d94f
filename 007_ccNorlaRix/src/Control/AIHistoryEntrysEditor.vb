' Shows AI history entries as a flat tree under one bold, non-selectable header root, with a
' delete icon in each entry's first cell. Fill must run before SetData: it sets the entry base
' type, the colours, the dark- or light-mode icons and the node styles. SetData loads a
' collection's tree item, and BeforeAssignTreeItem styles each node as it is created. The mouse
' handlers highlight the icon on hover and delete the entry when the button is released over it. A
' selection captured on mouse down is restored after a deletion.
Imports cc.NorlaRix.AI
Imports cc.NorlaRix.AI.AIHistoryEntry
Imports cc.NorlaRix.Build

Namespace Control
Public Class AIHistoryEntrysEditor
    Inherits TreeItemsEditor

    Public Enum Cols
        Creation
        Count
    End Enum

    Dim styleRoot As DevComponents.DotNetBar.ElementStyle
    Dim styleTextColor As DevComponents.DotNetBar.ElementStyle
    Dim Context As AITextControlContext
    Dim DeleteImage As Image
    Dim DeleteHiImage As Image
    ''' <summary>
    ''' Holds the collection last passed to SetData; Clear resets it to Nothing.
    ''' </summary>
    Dim AIHistoryEntrys As AIHistoryEntrys

    Public Sub Fill(Context As AITextControlContext)

        ' BeforeAssignTreeItem uses e.IsBaseType to tell entry nodes apart from the root and
        ' styles them differently.
        BaseType = GetType(AIHistoryEntry)

        Me.Context = Context

        IsPrinting = False
        IsEditable = False

        ColumnsVisible = False

        BackColor = AITextControlContext.Colors.ChatResponseDark
        ForeColor = SystemColors.Window

        BackgroundStyle.BackColor = BackColor
        BackgroundStyle.BackColor2 = BackColor

        IsHideNodeConnector = True

        ' Each mode has its own pair of icons: a normal delete image and a hover image swapped in
        ' by NodeMouseMove.
        If Convert.ToBoolean(Context.AISettings.IsDarkMode) Then
            DeleteImage = Global.cc.NorlaRix.My.Resources.navigate_cross1xihell
            DeleteHiImage = Global.cc.NorlaRix.My.Resources.Delete16ligred
        Else
            DeleteImage = Global.cc.NorlaRix.My.Resources.navigate_cross1xidBlk
            DeleteHiImage = Global.cc.NorlaRix.My.Resources.Delete16blkred
        End If

        MyBase.Fill()

        Indent = -2

        FirstColumn.Text = AIHistoryEntry.Texts.Creation

        styleRoot = Styles.GetStyle(AITextControlContext.Colors.ChatResponseDark, SystemColors.Window)
        styleRoot.Font = [Get].Bold(Font)
        styleRoot.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        styleRoot.MarginTop = 3
        styleRoot.MarginBottom = 2
        ' This negative margin and the root's NodesIndent of -8 pull the header and its entries
        ' toward the left edge.
        styleRoot.MarginLeft = -4

        styleTextColor = Styles.GetStyle(AITextControlContext.Colors.ChatResponseDark, SystemColors.Window)

        StyleBold.TextColor = AITextControlContext.Colors.ChatResponseDark

        StyleSelected = Styles.GetStyle(SystemColors.Window, BackColor)

    End Sub

    Public Sub Clear()
        MyBase.Clear()
        AIHistoryEntrys = Nothing
    End Sub

    Public Sub SetData(Value As AIHistoryEntrys)
        ' Clearing first means a Nothing value leaves the editor empty with no stored collection.
        Clear()
        AIHistoryEntrys = Value
        If Value Is Nothing Then
            MyBase.Clear()
        Else
            MyBase.SetData(Value.TreeItem)
            ' The root acts only as a header, so clicks cannot select it.
            RootNode.Selectable = False
        End If
    End Sub

    Public Sub Quit()
        MyBase.Quit()
        ' The control is disposed here, so it must not be used after Quit.
        Dispose()
    End Sub

    Private Sub AIHistoryEntrysEditor_BeforeAssignTreeItem(sender As Object, e As TreeItemsEditorBeforeEventArgs) Handles MyBase.BeforeAssignTreeItem
        If e.IsBaseType Then
            Dim AIHistoryEntry As AIHistoryEntry = DirectCast(e.Item, AIHistoryEntry)
            ' The entry node gets one extra cell, and the delete image goes into the Creation
            ' cell.
            e.Node.AddCells(1)
            e.Node.Style = styleTextColor
            e.Node.StyleMouseOver = StyleSelected
            e.Node.Cells(Cols.Creation).Images.Image = DeleteImage
        Else
            e.Node.Style = styleRoot
            e.Node.NodesIndent = -8
            e.Node.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Hidden
        End If
    End Sub

    Private Sub AIHistoryEntrysEditor_NodeMouseLeave(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles MyBase.NodeMouseLeave
        ' Without this, the highlighted icon would stay after the pointer leaves the node.
        e.Node.Cells(Cols.Creation).Images.ImageMouseOver = Nothing
    End Sub

    Private Sub AIHistoryEntrysEditor_NodeMouseMove(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles MyBase.NodeMouseMove
        If e.Node Is RootNode Then Exit Sub

        ' The hit zone is everything left of the image's right edge plus 2 pixels. If the image
        ' ends at x=20, any X up to 22 counts as over the icon. NodeMouseUp uses the same test.
        If e.X <= (e.Node.Cells(Cols.Creation).ImageBounds.Right + 2) Then
            e.Node.Cells(Cols.Creation).Images.ImageMouseOver = DeleteHiImage
        Else
            e.Node.Cells(Cols.Creation).Images.ImageMouseOver = Nothing
        End If

        ' Repaints the node so the new hover image shows at once.
        e.Node.Invalidate()

    End Sub

    Private mDownNode As DevComponents.AdvTree.Node

    Private Sub AIHistoryEntrysEditor_NodeMouseDown(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles MyBase.NodeMouseDown
        ' Records the selection before the click can change it, for use in NodeMouseUp.
        mDownNode = SelectedNode
    End Sub

    Private Sub AIHistoryEntrysEditor_NodeMouseUp(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles MyBase.NodeMouseUp
        If e.Node Is RootNode Then Exit Sub

        If e.X <= (e.Node.Cells(Cols.Creation).ImageBounds.Right + 2) Then
            ' The node is detached from the tree first; it is still cast below to reach its entry
            ' for Delete.
            RootNode.Nodes.Remove(e.Node)

            Dim TTItem = DirectCast(e.Node, Node)
            Dim AIHistoryEntry As AIHistoryEntry = DirectCast(TTItem.TreeItem.Item, AIHistoryEntry)

            AIHistoryEntry.Delete()

            ' If the deleted node was selected at mouse down, selection moves to the last
            ' remaining entry. Otherwise the earlier selection is restored, falling back to the
            ' last entry when there was none.
            If mDownNode Is e.Node Then
                SelectedNode = RootNode.LastNode
            Else
                SelectedNode = mDownNode
                If SelectedNode Is Nothing Then SelectedNode = RootNode.LastNode
            End If

            ' Cleared so a later mouse up cannot reuse a stale node.
            mDownNode = Nothing
        End If
    End Sub

End Class
End Namespace
