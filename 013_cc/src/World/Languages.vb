' Keeps an ordered list of LanguageId entries and exposes it as the root of a tree. The
' constructor taking a flag fills the list with the three base languages, led by the application
' language, and can add French, Spanish and Portuguese after them; the parameterless one leaves it
' empty. LanguagesItem presents the list as a root node whose children are the entries' own tree
' items.
Option Compare Text

Namespace World
Public Class Languages : Inherits List(Of LanguageId)

  Public Sub New()
  End Sub

  Public Sub New(AddAllLanguages As Boolean)
    If AddAllLanguages Then Me.AddAllLanguages() Else AddBaseLanguages()
  End Sub

  ''' <summary>
  ''' Matches the numeric-string Name of each entry, case-insensitively under Option Compare Text,
  ''' returning the first hit or Nothing.
  ''' </summary>
  Default Public Overloads ReadOnly Property Item(Name As String) As LanguageId
    Get
      For Each L In Me
        If L.Name = Name Then Return L
      Next
      Return Nothing
    End Get
  End Property

  Public Sub AddBaseLanguages()
    ' Only German, Italian and English application languages add anything; for French nothing is
    ' added here, so AddAllLanguages would then give just French, Spanish and Portuguese.
    Select Case NorlaRix.Application.LanguageId
      Case LanguageIds.German
        AddLanguage(LanguageIds.German)
        AddLanguage(LanguageIds.Italian)
        AddLanguage(LanguageIds.English)
      Case LanguageIds.Italian
        AddLanguage(LanguageIds.Italian)
        AddLanguage(LanguageIds.German)
        AddLanguage(LanguageIds.English)
      Case LanguageIds.English
        AddLanguage(LanguageIds.English)
        AddLanguage(LanguageIds.German)
        AddLanguage(LanguageIds.Italian)
    End Select
  End Sub

  Public Sub AddAllLanguages()
    AddBaseLanguages()
    AddLanguage(LanguageIds.French)
    AddLanguage(LanguageIds.Spanish)
    AddLanguage(LanguageIds.Portuguese)
  End Sub

  ''' <summary>
  ''' Links the new entry back to this list as its Parent before appending it.
  ''' </summary>
  Public Function AddLanguage(Language As LanguageIds) As LanguageId
    Dim T As New LanguageId(Me, Language)
    MyBase.Add(T)
    Return T
  End Function

  Public Shared DefaultText As String = [To].Language("Sprachen", "Lingue", "Languages")

  Private mTreeItem As LanguagesItem
  Public ReadOnly Property TreeItem As NorlaRix.Build.ITreeItem
    Get
      If mTreeItem Is Nothing Then mTreeItem = New LanguagesItem(Me)
      Return mTreeItem
    End Get
  End Property

End Class

Public Class LanguagesItem
  Implements NorlaRix.Build.ITreeItem

  Public Sub New(Languages As Languages)
    Me.Languages = Languages
  End Sub

  Public ReadOnly Languages As Languages

  Public ReadOnly Property HasSubItems As Boolean Implements NorlaRix.Build.ITreeItem.HasSubItems
    Get
      Return Languages.Count > 0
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
      Return Languages
    End Get
  End Property

  Public ReadOnly Property Name As String Implements NorlaRix.Build.ITreeItem.Name
    Get
      Return "Languages"
    End Get
  End Property

  Public ReadOnly Property ParentItem As NorlaRix.Build.ITreeItem Implements NorlaRix.Build.ITreeItem.ParentItem
    Get
      ' Nothing here makes this node the tree's root.
      Return Nothing
    End Get
  End Property

  Private mSubItems As NorlaRix.Build.TreeItems
  Public ReadOnly Property SubItems As NorlaRix.Build.ITreeItems Implements NorlaRix.Build.ITreeItem.SubItems
    Get
      ' The same TreeItems instance is reused but refilled on every read, so it mirrors the list
      ' as it is at that read.
      If mSubItems Is Nothing Then
        mSubItems = New NorlaRix.Build.TreeItems(Me)
      Else
        mSubItems.Clear()
      End If
      For Each L In Languages
        mSubItems.Add(L.TreeItem)
      Next
      Return mSubItems
    End Get
  End Property

  Private mText As String
  Public Property Text As String Implements NorlaRix.Build.ITreeItem.Text
    Get
      ' Falls back to the shared DefaultText when no text has been set.
      If mText = "" Then Return Languages.DefaultText Else Return mText
    End Get
    Set(value As String)
      mText = value
    End Set
  End Property
End Class

End Namespace
