' Wraps a Dir as a tree view node through ITreeItem, showing its subfolders and, when IsAddFiles
' is set, its files as children. Parent and child nodes come from each Dir's and File's own
' TreeItem, and file nodes are told that this node is their parent.
Option Compare Text

Imports cc.NorlaRix.Build

Namespace NorlaRix.Data
Public Class DirTreeItem
	Implements ITreeItem

	Public ReadOnly Dir As Dir
	Sub New(ByVal Dir As Dir)
		Me.Dir = Dir
	End Sub

	Public ReadOnly Property HasSubItems As Boolean Implements ITreeItem.HasSubItems
		Get
			' With files shown, any content counts as sub items; otherwise only subfolders do.
			Return If(IsAddFiles, Not Dir.IsEmpty, Dir.Dirs.Count > 0)
		End Get
	End Property

	Private mImageItem As ImageItem
	Public Property ImageItem As ImageItem Implements ITreeItem.ImageItem
		Get
			If mImageItem Is Nothing Then
				Return Nothing
			Else
				Return mImageItem
			End If
		End Get
		Set(ByVal value As ImageItem)
			mImageItem = value
		End Set
	End Property

	Public ReadOnly Property Item As Object Implements ITreeItem.Item
		Get
			Return Dir
		End Get
	End Property

	Public ReadOnly Property Name As String Implements ITreeItem.Name
		Get
			Return Dir.LongName
		End Get
	End Property

	Private ParentDir As Data.Dir
	Public ReadOnly Property ParentItem As ITreeItem Implements ITreeItem.ParentItem
		Get
			If ParentDir Is Nothing Then
				' Dir.Parent is cached once found; a Dir without a parent yields Nothing.
				ParentDir = Dir.Parent
			End If

			If ParentDir IsNot Nothing Then
				Return ParentDir.TreeItem
			Else
				Return Nothing
			End If
		End Get
	End Property

	Private mSubItems As TreeItems
	Public ReadOnly Property SubItems As ITreeItems Implements ITreeItem.SubItems
		Get
			' The same TreeItems instance is cleared and refilled on every read, so a caller
			' holding it sees the current folder contents.
			If mSubItems Is Nothing Then
				mSubItems = New TreeItems(Me)
			Else
				mSubItems.Clear()
			End If

			For Each SubDir In Dir.Dirs
				mSubItems.Add(SubDir.TreeItem)
			Next

			If IsAddFiles Then
				For Each File In Dir.Files
					' FilesItem also claims file nodes, so the parent is set to whichever node
					' listed the file last.
					CType(File.TreeItem, FileTreeItem).mParentItem = Me
					mSubItems.Add(File.TreeItem)
				Next
			End If

			Return mSubItems
		End Get
	End Property

	Public IsAddFiles As Boolean

	Private mText As String
	Public Property Text As String Implements ITreeItem.Text
		Get
			' Text falls back to Dir.Name when unset, while Name gives Dir.LongName.
			If mText = "" Then
				Return Dir.Name
			Else
				Return mText
			End If
		End Get
		Set(ByVal value As String)
			mText = value
		End Set
	End Property
End Class
End Namespace
