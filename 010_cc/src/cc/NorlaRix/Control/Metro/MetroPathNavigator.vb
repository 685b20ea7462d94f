' Shows a row of step items bound to a MetroTreeItemsContainer given through Fill. Before the
' container goes deeper, ParentItems records its last clicked tile under the new level. After the
' level changes, the row gains one step or is trimmed back to the new level. Clicking a step asks
' the container to navigate to the step's level minus one, and the row hides itself whenever it
' holds no steps. Tiles wrap tree items and route their clicks and assignments back to the
' container, which can cancel an assignment, while MetroTileColors reads colors for the tile enum
' through throwaway tiles.
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace cc.NorlaRix.Control.Metro
'Common version for PathNavigator and WorkflowStatusBar
Public Class MetroPathNavigator
	Inherits ProgressSteps

	''' <summary>
	''' Fill must be called before NavigateTo or any step click, because both use Editor.
	''' </summary>
	Private WithEvents Editor As MetroTreeItemsContainer
	''' <summary>
	''' Keyed by level and never pruned, so going back keeps old entries until going deeper
	''' overwrites them.
	''' </summary>
	Private ParentItems As New Hashtable
	Private mFontSize As Single

	Public Sub Fill(Editor As MetroTreeItemsContainer)
		Me.Editor = Editor
	End Sub

	''' <summary>
	''' Gets or sets default font size
	''' </summary>
	<System.ComponentModel.Category("Advanced")> _
	<System.ComponentModel.Browsable(True)> _
	Public Property FontSize As Single
		Get
			Return mFontSize
		End Get
		Set(value As Single)
			mFontSize = value
			' A zero or negative size is stored but leaves the current font unchanged.
			If value > 0 Then
				MyBase.Font = New Drawing.Font("Arial", value)
			End If
		End Set
	End Property

	Private Function AddStepItem(ByVal Level As Integer) As MetroStepItem
		' A level with no recorded parent reads Nothing, which yields a step labelled "Step n".
		Dim Item As MetroTreeItemsEditorItem = ParentItems(Level)
		Dim mStepItem As MetroStepItem
		If Item IsNot Nothing Then
			mStepItem = New MetroStepItem(Me, Item.TreeItem, Level)
		Else
			mStepItem = New MetroStepItem(Me, Nothing, Level)
		End If
		MyBase.Items.Add(mStepItem)
		RecalcWidth()
		Return mStepItem
	End Function

	''' <summary>
	''' Level is the number of steps kept: with 5 steps, Level 2 removes the last three, and 0 or a
	''' negative value removes them all.
	''' </summary>
	Private Sub RemoveStepItems(Level As Integer)
		If Level < 0 Then
			MyBase.Items.Clear()
		Else
			Do While MyBase.Items.Count > Level
				MyBase.Items.RemoveAt(MyBase.Items.Count - 1)
			Loop
		End If
		RecalcWidth()
	End Sub

	''' <summary>
	''' Keeps the control exactly as wide as the sum of its step widths.
	''' </summary>
	Private Sub RecalcWidth()
		Dim Width As Integer
		For Each mItem As MetroStepItem In MyBase.Items
			Width += mItem.Size.Width
		Next
		MyBase.Width = Width
	End Sub

	Public Sub NavigateTo(Level As Integer)
		Editor.NavigateTo(Level)
	End Sub

	Private Sub Editor_AfterClearSelection(sender As Object, e As EventArgs) Handles Editor.AfterClearSelection
		RemoveStepItems(0)
	End Sub

	Private Sub Editor_BeforeLevelChange(Sender As Object, ByVal e As MetroTreeItemsContainerLevelBeforeEventArgs) Handles Editor.BeforeLevelChange
		' Only a move deeper records a parent, since only that case adds a step in
		' AfterLevelChange.
		If e.NewLevel > e.OldLevel Then
			ParentItems(e.NewLevel) = Editor.LastClickedItem
		End If
	End Sub

	Private Sub Editor_AfterLevelChange(Sender As Object, ByVal e As MetroTreeItemsContainerLevelEventArgs) Handles Editor.AfterLevelChange
		If e.NewLevel > e.OldLevel Then
			' Adds a single step for the new level, even if the change skipped several levels.
			AddStepItem(e.NewLevel)
		ElseIf e.NewLevel < e.OldLevel Then
			RemoveStepItems(e.NewLevel)
		End If
		MyBase.RecalcSize()
		MyBase.Refresh()
		MyBase.Parent.Invalidate()
	End Sub

	Private Sub MetroPathNavigator_ItemAdded(sender As Object, e As EventArgs) Handles Me.ItemAdded
		UpdateVisibility()
	End Sub

	Private Sub MetroPathNavigator_ItemRemoved(sender As Object, e As ItemRemovedEventArgs) Handles Me.ItemRemoved
		UpdateVisibility()
	End Sub

	Private Sub MetroPathNavigator_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
		UpdateVisibility()
	End Sub

	''' <summary>
	''' Setting Visible raises VisibleChanged, which calls back into UpdateVisibility; this flag
	''' stops that nested call from running.
	''' </summary>
	Private OnVisibility As Boolean
	Private Sub UpdateVisibility()
		Dim NewValue As Object = (Items.Count > 0)
		If Not OnVisibility AndAlso Not (Visible = NewValue) Then
			OnVisibility = True
			Visible = NewValue
			MyBase.RecalcSize()
			If Parent IsNot Nothing Then Parent.Refresh()
			OnVisibility = False
		End If
	End Sub

End Class
'Common version for PathNavigator and WorkflowStatusBar
Public Class MetroStepItem
	Inherits StepItem

	Private ReadOnly Editor As MetroPathNavigator
	Public ReadOnly Level As Integer

	Public Sub New(Editor As MetroPathNavigator, TreeItem As Build.ITreeItem, Level As Integer)
		Me.Editor = Editor
		mTreeItem = TreeItem
		If TreeItem IsNot Nothing Then
			Text = TreeItem.Text
		Else
			' The step is not yet in Items here, so with two existing steps the text is "Step 3".
			Text = "Step " & (Me.Editor.Items.Count + 1)
		End If
		Me.Level = Level

		' Sizes grow with the font size above 9 and again from 13: FontSize 12 gives 138 x 46, and
		' FontSize 14 gives 150+12 = 162 wide and 50+4 = 54 high.
		Dim Width As Integer = 120
		Dim Height As Integer = 40
		If Editor.FontSize > 9 Then
			Width += (Editor.FontSize - 9) * 6
			Height += (Editor.FontSize - 9) * 2
			If Editor.FontSize >= 13 Then
				Width += (Editor.FontSize - 12) * 6
				Height += (Editor.FontSize - 12) * 2
			End If
		End If
		' The step is never shorter than the navigator; a taller step raises the navigator's
		' height and minimum height below.
		If Editor.Height > Height Then
			Height = Editor.Height
		End If
		Dim StepSize As New Size(Width, Height)
		MyBase.MinimumSize = StepSize
		Me.Size = StepSize
		If Me.Editor.Height < Height Then
			Me.Editor.MinimumSize = New Size(10, Height)
			Me.Editor.Height = Height
		End If
	End Sub

	Private mTreeItem As Build.ITreeItem
	Public ReadOnly Property TreeItem As Build.ITreeItem
		Get
			Return mTreeItem
		End Get
	End Property

	Private Sub MetroStepItem_Click(sender As Object, e As EventArgs) Handles Me.Click
		Editor.NavigateTo(Level - 1)
	End Sub

End Class
'Common version for PathNavigator and LostAndFoundEditor
Public Class MetroTreeItemsEditorItem
	Inherits DevComponents.DotNetBar.Metro.MetroTileItem

	Private ReadOnly Editor As MetroTreeItemsContainer

	Public Sub New(Editor As MetroTreeItemsContainer, TreeItem As Build.ITreeItem)
		Me.Editor = Editor
		Update(TreeItem)
	End Sub

	Public Sub New(Editor As MetroTreeItemsContainer, TreeItem As Build.ITreeItem, TileColor As DevComponents.DotNetBar.Metro.eMetroTileColor)
		Me.Editor = Editor
		Update(TreeItem)
		MyBase.TileColor = TileColor
	End Sub

	''' <summary>
	''' Reads the first frame's effective background; a tile with no frames returns the default
	''' Color value.
	''' </summary>
	Public Function GetTileColor() As Color
		If MyBase.Frames.Count <> 0 Then
			Return MyBase.Frames(0).EffectiveStyle.BackColor
		End If
	End Function

	Public Shared Function GetColorFrom(TileColor As DevComponents.DotNetBar.Metro.eMetroTileColor) As Color
		Dim TileItem As New DevComponents.DotNetBar.Metro.MetroTileItem
		TileItem.TileColor = TileColor
		GetColorFrom = TileItem.Frames(0).EffectiveStyle.BackColor
		TileItem.Dispose()
	End Function

	Private mTreeItem As Build.ITreeItem
	Public ReadOnly Property TreeItem As Build.ITreeItem
		Get
			Return mTreeItem
		End Get
	End Property

	''' <summary>
	''' When the container cancels, the tile keeps its previous tree item, name, text and image. The
	''' same argument object is passed to the After call.
	''' </summary>
	Public Sub Update(TreeItem As Build.ITreeItem)
		Dim e As New Build.TreeItemBeforeEventArgs(TreeItem)
		Editor.DoBeforeAssignTreeItem(e)
		If e.Cancel Then
			Exit Sub
		End If
		'info: must be set BEFORE assigning Name, Text, Image and Color
		mTreeItem = TreeItem

		MyBase.Name = TreeItem.Name
		MyBase.Text = TreeItem.Text
		' An image is only ever set, never cleared, so a tile updated to an item without an image
		' keeps the old one unless the plus icon applies.
		If TreeItem.ImageItem Is Nothing Then
			If TreeItem.HasSubItems Then
				MyBase.Image = Global.My.Resources.plus16i
			End If
		Else
			MyBase.Image = TreeItem.ImageItem.Image(Editor.ImageSize)
		End If
		Editor.DoAfterAssignTreeItem(e)
	End Sub

	''' <summary>
	''' mChecked is the value that counts. The overrides below pass on change notifications only
	''' while the base Checked matches it, and the CheckedChanged handler forces the base back to
	''' it, so the check state changes only through IsChecked.
	''' </summary>
	Private mChecked As Boolean
	Public Property IsChecked As Boolean
		Get
			Return mChecked
		End Get
		Set(value As Boolean)
			mChecked = value
			MyBase.Checked = value
		End Set
	End Property

	Protected Overrides Sub OnCheckedChanged(oldValue As Boolean, newValue As Boolean)
		If MyBase.Checked = mChecked Then 'Metro Bug
			MyBase.OnCheckedChanged(oldValue, newValue)
		End If
	End Sub

	Protected Overrides Sub OnCheckedChanged(e As System.EventArgs)
		If MyBase.Checked = mChecked Then 'Metro Bug
			MyBase.OnCheckedChanged(e)
		End If
	End Sub

	Private Sub MetroTreeItemsEditorItem_CheckedChanged(sender As Object, e As EventArgs) Handles Me.CheckedChanged
		MyBase.Checked = mChecked 'Metro Bug
	End Sub

	Private Sub MetroTreeItemsEditorItem_Click(sender As Object, e As EventArgs) Handles Me.Click
		Editor.DoItemClick(Me)
	End Sub

	Private Sub MetroTreeItemsEditorItem_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
		Editor.DoItemDoubleClick(Me)
	End Sub

End Class

Public Class MetroTreeItemsEditorItemEventArgs
	Inherits System.EventArgs

	Public ReadOnly Item As MetroTreeItemsEditorItem

	Public Sub New(Item As MetroTreeItemsEditorItem)
		Me.Item = Item
	End Sub

End Class

Public Class MetroTreeItemsEditorItemBeforeEventArgs
	Inherits MetroTreeItemsEditorItemEventArgs

	Public Cancel As Boolean

	Public Sub New(Item As MetroTreeItemsEditorItem)
		MyBase.New(Item)
	End Sub

End Class

Public Class MetroTileColors
	Inherits FixedStyleColors

	Public Sub New()
		' Creates one entry per enum value, with the enum's integer as StyleValue and its name as
		' StyleName.
		For Each TileColor As DevComponents.DotNetBar.Metro.eMetroTileColor In Cln.Enum.Items(Of DevComponents.DotNetBar.Metro.eMetroTileColor)()
			AddStyleColor(GetColorOf(TileColor), TileColor, TileColor.ToString)
		Next
		DefaultText = cc.To.Language("Kachelfarbe", "Colore quadri (tiles)", "Tiles color")
	End Sub

	''' <summary>
	''' Creates a temporary tile with the given color, reads its first frame's background, then
	''' disposes the tile.
	''' </summary>
	Public Shared Function GetColorOf(TileColor As Object) As Color
		Dim TileItem As New DevComponents.DotNetBar.Metro.MetroTileItem
		TileItem.TileColor = TileColor
		GetColorOf = TileItem.Frames(0).EffectiveStyle.BackColor
		TileItem.Dispose()
	End Function

	''' <summary>
	''' Searches linearly and builds a temporary tile per value. It returns the first value whose
	''' color is equal, or the enum's zero value when none matches.
	''' </summary>
	Public Shared Function GetTileColorOf(ByVal Color As System.Drawing.Color) As DevComponents.DotNetBar.Metro.eMetroTileColor
		For Each item As DevComponents.DotNetBar.Metro.eMetroTileColor In Cln.Enum.Items(Of DevComponents.DotNetBar.Metro.eMetroTileColor)()
			If GetColorOf(item) = Color Then Return item
		Next
	End Function

End Class

End Namespace
