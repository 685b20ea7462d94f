' Event arguments that carry a tree item, one kind with a Cancel flag, and TreeItems, a list of
' ITreeItem that finds children by name, searches a whole tree depth-first and sorts by display
' text. Option Compare Text makes every name and text comparison here case-insensitive.
Option Compare Text
Imports System.Collections.Generic
Namespace NorlaRix.Build
Public Class TreeItemEventArgs
  Inherits System.EventArgs
  Public ReadOnly TreeItem As ITreeItem
  Public Sub New(ByVal TreeItem As ITreeItem)
    Me.TreeItem = TreeItem
  End Sub
  ''' <summary>
  ''' Returns Nothing when no tree item was given.
  ''' </summary>
  Public ReadOnly Property Item As Object
    Get
      If Not TreeItem Is Nothing Then
        Return TreeItem.Item
      End If
    End Get
  End Property
End Class
Public Class TreeItemBeforeEventArgs
  Inherits TreeItemEventArgs
  Public Cancel As Boolean
  Public Sub New(ByVal TreeItem As ITreeItem)

    MyBase.New(TreeItem)
  End Sub
End Class

Public Class TreeItems
    Inherits List(Of ITreeItem)
	Implements ITreeItems

Private mParentItem As ITreeItem
Public Sub New(ByVal ParentItem As ITreeItem)
	mParentItem = ParentItem
End Sub
''' <summary>
''' An empty or Nothing name returns False without scanning, so an unnamed item is never found this
''' way.
''' </summary>
Public Overloads Function Contains(ByVal Name As String) As Boolean
	If Name > String.Empty Then
		For Each Item As ITreeItem In Me
			If Item.Name = Name Then
				Return True
			End If
		Next
	End If
	Contains = False
End Function
Default Public Overloads ReadOnly Property Item(ByVal Name As String) As ITreeItem
	Get
		If Name > String.Empty Then
			Dim Ret As ITreeItem
			For Each Ret In Me
				If Ret.Name = Name Then
					Return Ret
				End If
			Next
		End If
		Return Nothing
	End Get
End Property
''' <summary>
''' A Nothing value returns Nothing.
''' </summary>
Public Function GetItemInTree(ByVal Value As ITreeItem) As ITreeItem Implements ITreeItems.GetItemInTree
	If Not Value Is Nothing Then
		Return GetItemInTree(Value.Name)
	End If
End Function
''' <summary>
''' Searches depth-first: each item's own name is tested before its sub-items are searched. The
''' first match in that order wins, even over a same-named item that comes later at a shallower
''' level.
''' </summary>
Public Function GetItemInTree(ByVal Name As String) As ITreeItem Implements ITreeItems.GetItemInTree
	Dim Ret As ITreeItem
	For Each Ret In Me
		If Ret.Name = Name Then
			Return Ret
		ElseIf Ret.HasSubItems Then
			Ret = Ret.SubItems.GetItemInTree(Name)
			If Not Ret Is Nothing Then
				Return Ret
			End If
		End If
  Next
  Return Nothing
End Function
Public ReadOnly Property ParentItem As ITreeItem Implements ITreeItems.ParentItem
	Get
		Return mParentItem
	End Get
End Property
Public Shared Function ContainsItem(ByVal TreeItems As TreeItems, ByVal Name As String) As Boolean
	Dim Item As ITreeItem
	For Each Item In TreeItems
		If Item.Name = Name Then
			Return True
		End If
	Next
	ContainsItem = False
End Function
Public Shared Function GetItemByName(ByVal TreeItems As TreeItems, ByVal Name As String) As ITreeItem
	Dim Item As ITreeItem
	For Each Item In TreeItems
		If Item.Name = Name Then
			Return Item
		End If
	Next
	Return Nothing
End Function
Public Shared Function HasSubItems(ByVal Item As ITreeItem) As Boolean
	If Item.HasSubItems Then
		Return True
	End If
	Return False
End Function
Public Overloads Sub Sort()
	Sort(New Comparer)
End Sub
Public Overloads Shared Sub SortItems(ByVal Items As ITreeItems)
	' Items must actually be a List(Of ITreeItem), or DirectCast throws InvalidCastException.
	DirectCast(Items, List(Of ITreeItem)).Sort(New Comparer)
End Sub
Private Class Comparer
	Implements System.Collections.Generic.IComparer(Of ITreeItem)
  ''' <summary>
  ''' Orders by Text ascending, so for x "beta" and y "Alpha" it returns 1. A Nothing text compares
  ''' as empty and sorts first.
  ''' </summary>
  Public Function Compare(ByVal x As ITreeItem, ByVal y As ITreeItem) As Integer Implements System.Collections.Generic.IComparer(Of ITreeItem).Compare
    Dim xValue, yValue As String
    xValue = x.Text
    yValue = y.Text

    If xValue <> "" Then
      xValue = xValue.ToLower
    End If
    If yValue <> "" Then
      yValue = yValue.ToLower
    End If


    If xValue < yValue Then
			Return -1
    ElseIf xValue > yValue Then
			Return 1
    Else
			Return 0
    End If
  End Function

  End Class
  End Class
End Namespace
