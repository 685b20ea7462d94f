Option Compare Text

Namespace Country

    ''' <summary>
    ''' One named text in German, Italian and English, as held by LanguageTexts.
    ''' </summary>
    <Serializable()> Public Class LanguageText

        Public ReadOnly Parent As LanguageTexts

        Public Name As String
        Public DE As String
        Public IT As String
        Public EN As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal Parent As LanguageTexts)
            Me.Parent = Parent
        End Sub

        ''' <summary>
        ''' Any language other than German or Italian gives EN.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal LanguageId As World.LanguageIds) As String
            Get
                Select Case LanguageId
                    Case World.LanguageIds.German : Return DE
                    Case World.LanguageIds.Italian : Return IT
                    Case Else : Return EN
                End Select
            End Get
        End Property

        ''' <summary>
        ''' The text in the application language.
        ''' </summary>
        Public ReadOnly Property ActiveText() As String
            Get
                Return Item(NorlaRix.Application.LanguageId)
            End Get
        End Property

        <NonSerialized()> _
        Private mTreeItem As LanguageTextItem

        Public ReadOnly Property TreeItem() As NorlaRix.Build.ITreeItem
            Get
                If mTreeItem Is Nothing Then mTreeItem = New LanguageTextItem(Me)
                Return mTreeItem
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Leaf tree node of one LanguageText; its parent is the node of the owning LanguageTexts.
    ''' </summary>
    Public Class LanguageTextItem
        Implements NorlaRix.Build.ITreeItem

        Public ReadOnly LanguageText As LanguageText

        Public Sub New(ByVal LanguageText As LanguageText)
            Me.LanguageText = LanguageText
        End Sub

        Public ReadOnly Property HasSubItems() As Boolean Implements NorlaRix.Build.ITreeItem.HasSubItems
            Get
                Return False
            End Get
        End Property

        Private mImageItem As NorlaRix.Build.ImageItem

        Public Property ImageItem() As NorlaRix.Build.ImageItem Implements NorlaRix.Build.ITreeItem.ImageItem
            Get
                Return mImageItem
            End Get
            Set(ByVal Value As NorlaRix.Build.ImageItem)
                mImageItem = Value
            End Set
        End Property

        Public ReadOnly Property Item() As Object Implements NorlaRix.Build.ITreeItem.Item
            Get
                Return LanguageText
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements NorlaRix.Build.ITreeItem.Name
            Get
                Return LanguageText.Name
            End Get
        End Property

        Public ReadOnly Property ParentItem() As NorlaRix.Build.ITreeItem Implements NorlaRix.Build.ITreeItem.ParentItem
            Get
                If LanguageText.Parent Is Nothing Then Return Nothing
                Return LanguageText.Parent.TreeItem
            End Get
        End Property

        Public ReadOnly Property SubItems() As NorlaRix.Build.ITreeItems Implements NorlaRix.Build.ITreeItem.SubItems
            Get
                Return Nothing
            End Get
        End Property

        Private mText As String

        Public Property Text() As String Implements NorlaRix.Build.ITreeItem.Text
            Get
                ' Falls back to the text in the application language.
                If mText = "" Then Return LanguageText.ActiveText
                Return mText
            End Get
            Set(ByVal Value As String)
                mText = Value
            End Set
        End Property
    End Class

End Namespace
