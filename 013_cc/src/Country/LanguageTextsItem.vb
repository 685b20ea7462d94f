' Shows a LanguageTexts list as a root node of an ITreeItem tree, with one child per LanguageText
' taken from that entry's own TreeItem. The node keeps no copy of the texts: HasSubItems, Name,
' SubItems and the fallback Text read the list on each access.
Option Compare Text

Namespace Country

    Public Class LanguageTextsItem
        Implements NorlaRix.Build.ITreeItem

        Public ReadOnly LanguageTexts As LanguageTexts

        Public Sub New(ByVal LanguageTexts As LanguageTexts)
            Me.LanguageTexts = LanguageTexts
        End Sub

        Public ReadOnly Property HasSubItems() As Boolean Implements NorlaRix.Build.ITreeItem.HasSubItems
            Get
                ' Follows the live count of the list.
                Return LanguageTexts.Count > 0
            End Get
        End Property

        Private mImageItem As NorlaRix.Build.ImageItem

        Public Property ImageItem() As NorlaRix.Build.ImageItem Implements NorlaRix.Build.ITreeItem.ImageItem
            Get
                If mImageItem Is Nothing Then Return Nothing
                Return mImageItem
            End Get
            Set(ByVal Value As NorlaRix.Build.ImageItem)
                mImageItem = Value
            End Set
        End Property

        Public ReadOnly Property Item() As Object Implements NorlaRix.Build.ITreeItem.Item
            Get
                Return LanguageTexts
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements NorlaRix.Build.ITreeItem.Name
            Get
                ' Prefixed with "LanguageTexts", so the name changes whenever the list's
                ' DefaultText does.
                Return "LanguageTexts" & LanguageTexts.DefaultText
            End Get
        End Property

        Public ReadOnly Property ParentItem() As NorlaRix.Build.ITreeItem Implements NorlaRix.Build.ITreeItem.ParentItem
            Get
                ' Always Nothing, because this node is a root.
                Return Nothing
            End Get
        End Property

        Private mSubItems As NorlaRix.Build.TreeItems

        ''' <summary>
        ''' Rebuilt on every read: one TreeItems instance is reused, cleared and refilled from the
        ''' current list. A caller holding an earlier reference therefore sees its contents change.
        ''' </summary>
        Public ReadOnly Property SubItems() As NorlaRix.Build.ITreeItems Implements NorlaRix.Build.ITreeItem.SubItems
            Get
                If mSubItems Is Nothing Then
                    mSubItems = New NorlaRix.Build.TreeItems(Me)
                Else
                    mSubItems.Clear()
                End If


                For Each LT As LanguageText In LanguageTexts
                    mSubItems.Add(LT.TreeItem)
                Next

                Return mSubItems
            End Get
        End Property

        Private mText As String

        Public Property Text() As String Implements NorlaRix.Build.ITreeItem.Text
            Get
                ' Falls back to the list's DefaultText until a non-empty Text is assigned, and
                ' assigning "" brings the fallback back.
                If mText = "" Then
                    Return LanguageTexts.DefaultText
                Else
                    Return mText
                End If
            End Get
            Set(ByVal Value As String)
                mText = Value
            End Set
        End Property
    End Class

End Namespace
