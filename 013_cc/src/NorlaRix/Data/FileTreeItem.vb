' Presents a File as a leaf node of a tree view through ITreeItem, with no sub items. Its image
' comes from the file's icon unless one is set from outside, and its parent is either the node
' that listed it or the TreeItem of the file's folder.
Option Compare Text

Imports System.Drawing
Imports cc.NorlaRix.Build

Namespace NorlaRix.Data
Public Class FileTreeItem
	Implements ITreeItem

	Public ReadOnly File As File
	Sub New(ByVal File As File)
		Me.File = File
	End Sub

	Public ReadOnly Property HasSubItems As Boolean Implements ITreeItem.HasSubItems
		Get
			Return False
		End Get
	End Property

	Private ImageDone As Boolean
	Private mImageItem As ImageItem
	Private FileImageItem As ImageItem
	Public Property ImageItem As ImageItem Implements ITreeItem.ImageItem
		Get
			If mImageItem Is Nothing Then
				' The icon is converted once: ImageDone stops further attempts after success or
				' when the file has no icon, while a failed conversion leaves it unset so the next
				' read tries again.
				If Not ImageDone Then
					Dim Icon As Icon = File.Icon
					If Icon IsNot Nothing Then
						Dim Image = Icon.ToBitmap()
						If Image IsNot Nothing Then
							ImageDone = True
							FileImageItem = New ImageItem("Image", Image)
						End If
					Else
						ImageDone = True
						Return Nothing
					End If
				End If
				Return FileImageItem
			Else
				' An image set from outside takes precedence over the file icon.
				Return mImageItem
			End If
		End Get
		Set(ByVal value As ImageItem)
			mImageItem = value
		End Set
	End Property

	Public ReadOnly Property Item As Object Implements ITreeItem.Item
		Get
			Return File
		End Get
	End Property

	Public ReadOnly Property Name As String Implements ITreeItem.Name
		Get
			Return File.LongName
		End Get
	End Property

	Private ParentDir As Data.Dir
	Friend mParentItem As ITreeItem
	Public ReadOnly Property ParentItem As ITreeItem Implements ITreeItem.ParentItem
		Get
			' DirTreeItem and FilesItem set mParentItem when they list this file; without it the
			' folder's TreeItem is used, found through File.Dir and cached.
			If mParentItem IsNot Nothing Then
				Return mParentItem
			Else
				If ParentDir Is Nothing Then
					ParentDir = File.Dir
				End If
				Return ParentDir.TreeItem
			End If
		End Get
	End Property

	Public ReadOnly Property SubItems As ITreeItems Implements ITreeItem.SubItems
		Get
			Return Nothing
		End Get
	End Property

	Private mText As String
	Public Property Text As String Implements ITreeItem.Text
		Get
			' Falls back to File.Name when no text is set.
			If mText = "" Then
				Return File.Name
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
