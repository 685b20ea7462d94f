' Keeps ImageItem objects by name and answers image requests by name and size, returning Nothing
' for unknown names. Personal keys remap requested names to other names; they are kept in the
' registry setting bag "PersonalImageKeys" and loaded on first use.
Option Compare Text

Namespace NorlaRix.Build
Public Class ImageItems
    Inherits Generic.Dictionary(Of String, ImageItem)

    Private HasPersonalKeys As Boolean
    Private mPersonalKeys As Data.Bag

    ''' <summary>
    ''' An item whose Name is already present is ignored, so the first item added under a name is
    ''' kept.
    ''' </summary>
    Public Sub Add(Item As ImageItem)
        If Not ContainsKey(Item.Name) Then
            MyBase.Add(Item.Name, Item)
        End If
    End Sub

    Default Public Overloads ReadOnly Property Item(Key As String, ImageSize As ImageSizes) As Image
        Get
            If ContainsKey(Key) Then
                Return MyBase.Item(Key)(ImageSize)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(Key As String, Size As Size) As Image
        Get
            If ContainsKey(Key) Then
                Return MyBase.Item(Key)(Size)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property PersonalImage(Key As String, ImageSize As ImageSizes) As Image
        Get
            ' Called first so that the bag is loaded and HasPersonalKeys is set before it is
            ' tested.
            PersonalKeys()
            If HasPersonalKeys Then
                Dim pk As String = PersonalKeys.TextValue(Key)
                ' Any non-empty mapped name replaces the key; otherwise the original key is used.
                If pk > "" Then Key = pk
            End If
            Return Item(Key, ImageSize)
        End Get
    End Property
    Public ReadOnly Property PersonalImage(Key As String, Size As Size) As Image
        Get
            Return PersonalImage(Key, ImageItem.ImageSizeOf(Size))
        End Get
    End Property
    Public Property PersonalItemKey(Key As String) As String
        Get
            Return PersonalKeys.TextValue(Key)
        End Get
        Set(value As String)
            ' Each assignment writes the whole bag back to the registry setting.
            PersonalKeys.TextValue(Key) = value
            My.LayoutMaster.RegistrySettingBag("PersonalImageKeys") = PersonalKeys
            HasPersonalKeys = True
        End Set
    End Property

    Private Function PersonalKeys() As Data.Bag
        If mPersonalKeys Is Nothing Then
            mPersonalKeys = My.LayoutMaster.RegistrySettingBag("PersonalImageKeys")
            ' An empty stored bag leaves HasPersonalKeys False, so lookups skip the remapping
            ' until a key is assigned.
            HasPersonalKeys = Not mPersonalKeys.IsEmpty
        End If
        Return mPersonalKeys
    End Function

End Class
End Namespace
