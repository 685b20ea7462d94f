' Presents a whole TextValues list as a root node for the tree interface. It has no parent,
' reports children only when the list is not empty, and exposes each entry's own cached
' TextValueItem as a child. Its name is "TextValues" followed by the list caption.
Option Compare Text

Namespace NorlaRix.Text
Public Class TextValuesItem : Implements Build.ITreeItem

    Public ReadOnly TextValues As TextValues

    Public Sub New(ByVal TextValues As TextValues)
        Me.TextValues = TextValues
    End Sub

    Public ReadOnly Property HasSubItems As Boolean Implements Build.ITreeItem.HasSubItems
        Get
            Return TextValues.Count > 0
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
            Return TextValues
        End Get
    End Property

    Public ReadOnly Property Name As String Implements Build.ITreeItem.Name
        Get
            Return "TextValues" & TextValues.Text
        End Get
    End Property

    Public ReadOnly Property ParentItem As Build.ITreeItem Implements Build.ITreeItem.ParentItem
        Get
            Return Nothing
        End Get
    End Property

    Private mSubItems As Build.TreeItems
    Public ReadOnly Property SubItems As Build.ITreeItems Implements Build.ITreeItem.SubItems
        Get
            ' One TreeItems instance is kept and refilled on every read. The children therefore
            ' always match the list's current contents, and any earlier reference a caller holds
            ' changes as well.
            If mSubItems Is Nothing Then
                mSubItems = New Build.TreeItems(Me)
            Else
                mSubItems.Clear()
            End If
            For Each Value As TextValue In TextValues
                mSubItems.Add(Value.TreeItem)
            Next
            Return mSubItems
        End Get
    End Property

    Private mText As String
    Public Property Text As String Implements Build.ITreeItem.Text
        Get
            ' An unset or empty override compares equal to "" under Option Compare Text, so the
            ' list caption shows instead.
            If mText = "" Then Return TextValues.Text Else Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property
End Class
End Namespace
