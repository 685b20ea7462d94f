' Wraps one LanguageIds value for display in a tree. LanguageId keeps the value and the Languages
' list that owns it, and lazily builds a LanguageIdItem that presents it as a leaf whose parent is
' that list's tree item. The two event argument classes carry a LanguageId, and the Before variant
' adds a Cancel flag for handlers to set.
Option Compare Text

Namespace World
Public Class LanguageId

  Public Sub New(Parent As Languages, Language As LanguageIds)
    Me.Parent = Parent
    Me.Language = Language
  End Sub

  Public ReadOnly Parent As Languages
  Public ReadOnly Language As LanguageIds

  ''' <summary>
  ''' A shared initializer runs once, so the caption stays in whatever language [To].Language
  ''' resolves when the class is first used.
  ''' </summary>
  Public Shared DefaultText As String = [To].Language("Sprache", "Lingua", "Language")

  Public ReadOnly Property Name As String
    Get
      ' The name is the enum's number as a string, and this is the key that the Languages name
      ' indexer matches.
      Return CInt(Language).ToString()
    End Get
  End Property

  Public ReadOnly Property Text As String
    Get
      Return World.Language.ToText(Language)
    End Get
  End Property

  ''' <summary>
  ''' Uses only its argument, not this instance's language.
  ''' </summary>
  Public Function GetText(Language As LanguageIds) As String
    Return World.Language.ToText(Language)
  End Function

  Private mTreeItem As LanguageIdItem
  Public ReadOnly Property TreeItem As NorlaRix.Build.ITreeItem
    Get
      ' Created once and cached, so repeated reads return the same tree item.
      If mTreeItem Is Nothing Then mTreeItem = New LanguageIdItem(Me)
      Return mTreeItem
    End Get
  End Property

End Class

Public Class LanguageIdItem
  Implements NorlaRix.Build.ITreeItem

  Public Sub New(LanguageId As LanguageId)
    Me.LanguageId = LanguageId
  End Sub

  Public ReadOnly LanguageId As LanguageId

  Public ReadOnly Property HasSubItems As Boolean Implements NorlaRix.Build.ITreeItem.HasSubItems
    Get
      Return False
    End Get
  End Property

  Private mImageItem As NorlaRix.Build.ImageItem
  Public Property ImageItem As NorlaRix.Build.ImageItem Implements NorlaRix.Build.ITreeItem.ImageItem
    Get
      If mImageItem Is Nothing Then Return Nothing Else Return mImageItem
    End Get
    Set(value As NorlaRix.Build.ImageItem)
      mImageItem = value
    End Set
  End Property

  Public ReadOnly Property Item As Object Implements NorlaRix.Build.ITreeItem.Item
    Get
      Return LanguageId
    End Get
  End Property

  Public ReadOnly Property Name As String Implements NorlaRix.Build.ITreeItem.Name
    Get
      Return LanguageId.Name
    End Get
  End Property

  Public ReadOnly Property ParentItem As NorlaRix.Build.ITreeItem Implements NorlaRix.Build.ITreeItem.ParentItem
    Get
      Return LanguageId.Parent.TreeItem
    End Get
  End Property

  Public ReadOnly Property SubItems As NorlaRix.Build.ITreeItems Implements NorlaRix.Build.ITreeItem.SubItems
    Get
      Return Nothing
    End Get
  End Property

  Private mText As String
  Public Property Text As String Implements NorlaRix.Build.ITreeItem.Text
    Get
      ' An unset or empty text falls back to the language's display name.
      If mText = "" Then Return LanguageId.Text Else Return mText
    End Get
    Set(value As String)
      mText = value
    End Set
  End Property

End Class

Public Class LanguageIdEventArgs : Inherits EventArgs
  Public Sub New(LanguageId As LanguageId)
    Me.LanguageId = LanguageId
  End Sub

  Public ReadOnly LanguageId As LanguageId
End Class

Public Class LanguageIdBeforeEventArgs : Inherits LanguageIdEventArgs
  Public Sub New(LanguageId As LanguageId)
    MyBase.New(LanguageId)
  End Sub
  Public Cancel As Boolean
End Class
End Namespace
