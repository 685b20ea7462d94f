' Describes a tree node: name, text, image, the item it wraps, its parent and child items.
' ITreeItemGroupText adds a settable group text.
Namespace NorlaRix.Build

   Public Interface ITreeItem
      ReadOnly Property Name() As String
      Property Text() As String
      Property ImageItem() As ImageItem
      ReadOnly Property HasSubItems() As Boolean
      ReadOnly Property SubItems() As ITreeItems
      ReadOnly Property Item() As Object
      ReadOnly Property ParentItem() As ITreeItem
   End Interface

   Public Interface ITreeItemGroupText
      Property GroupText() As String
   End Interface

End Namespace
