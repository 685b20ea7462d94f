' Presents one TextValue as a leaf node for the tree interface. It never has children, takes its
' name from the value, and uses the owning list's node as its parent. Its display text can be
' overridden locally without touching the value.
Option Compare Text

Namespace NorlaRix.Text
Public Class TextValueItem : Implements Build.ITreeItem
    Public ReadOnly TextValue As TextValue

    Public Sub New(ByVal TextValue As TextValue)
        Me.TextValue = TextValue
    End Sub

    Public ReadOnly Property HasSubItems As Boolean Implements Build.ITreeItem.HasSubItems
        Get
            Return False
        End Get
    End Property

    Private mImageItem As Build.ImageItem
    Public Property ImageItem As Build.ImageItem Implements Build.ITreeItem.ImageItem
        Get
            If mImageItem Is Nothing Then Return Nothing Else Return mImageItem
        End Get
        Set(ByVal value As Build.ImageItem)
            mImageItem = value
        End Set
    End Property

    Public ReadOnly Property Item As Object Implements Build.ITreeItem.Item
        Get
            Return TextValue
        End Get
    End Property

    Public ReadOnly Property Name As String Implements Build.ITreeItem.Name
        Get
            Return TextValue.Name
        End Get
    End Property

    Public ReadOnly Property ParentItem As Build.ITreeItem Implements Build.ITreeItem.ParentItem
        Get
            ' Parent is set only by the TextValue constructor that takes a list, as TextValues.Add
            ' uses. Values built any other way have no parent node.
            If TextValue.Parent IsNot Nothing Then Return TextValue.Parent.TreeItem Else Return Nothing
        End Get
    End Property

    Public ReadOnly Property SubItems As Build.ITreeItems Implements Build.ITreeItem.SubItems
        Get
            Return Nothing
        End Get
    End Property

    Private mText As String
    Public Property Text As String Implements Build.ITreeItem.Text
        Get
            ' Under Option Compare Text an unset mText (Nothing) equals "", so the live value text
            ' shows until an override is assigned. Assigning "" restores the live text.
            If mText = "" Then Return TextValue.Text Else Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property
End Class
End Namespace
