' List of tree items that knows its parent item and offers GetItemInTree by name or by item.
Imports System.Collections.Generic

Namespace NorlaRix.Build

   Public Interface ITreeItems
      Inherits IList(Of ITreeItem)
      Function GetItemInTree(Name As String) As ITreeItem
      Function GetItemInTree(Item As ITreeItem) As ITreeItem
      ReadOnly Property ParentItem() As ITreeItem
   End Interface
End Namespace
