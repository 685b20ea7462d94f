Option Compare Text

Namespace NorlaRix.Net

''' <summary>
''' A list of addresses. Add makes the list the address's Parent, so its tree item finds this list's
''' tree item as ParentItem.
''' </summary>
Public Class EmailAddresses
    Inherits System.Collections.Generic.List(Of EmailAddress)

    Public Shadows Sub Add(ByVal Address As EmailAddress)
        Address.Parent = Me
        MyBase.Add(Address)
    End Sub

    Private mTreeItem As EmailAddressesItem
    Public ReadOnly Property TreeItem() As Build.ITreeItem
        Get
            If mTreeItem Is Nothing Then mTreeItem = New EmailAddressesItem(Me)
            Return mTreeItem
        End Get
    End Property

End Class

''' <summary>
''' Tree node for the whole list, always a root; its sub-items are the addresses' own tree items.
''' </summary>
Public Class EmailAddressesItem
    Implements Build.ITreeItem

    Public ReadOnly Addresses As EmailAddresses
    Private mImageItem As Build.ImageItem
    Private mText As String
    Private mSubItems As Build.TreeItems

    Public Sub New(ByVal Addresses As EmailAddresses)
        Me.Addresses = Addresses
    End Sub

    Public ReadOnly Property HasSubItems As Boolean Implements Build.ITreeItem.HasSubItems
        Get
            Return Addresses.Count > 0
        End Get
    End Property

    Public Property ImageItem As Build.ImageItem Implements Build.ITreeItem.ImageItem
        Get
            Return mImageItem
        End Get
        Set(ByVal value As Build.ImageItem)
            mImageItem = value
        End Set
    End Property

    Public ReadOnly Property Item As Object Implements Build.ITreeItem.Item
        Get
            Return Addresses
        End Get
    End Property

    Public ReadOnly Property Name As String Implements Build.ITreeItem.Name
        Get
            Return "EmailAddresses"
        End Get
    End Property

    Public ReadOnly Property ParentItem As Build.ITreeItem Implements Build.ITreeItem.ParentItem
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SubItems As Build.ITreeItems Implements Build.ITreeItem.SubItems
        Get
            If mSubItems Is Nothing Then
                mSubItems = New Build.TreeItems(Me)
            Else
                mSubItems.Clear()
            End If
            For Each Address As EmailAddress In Addresses
                mSubItems.Add(Address.TreeItem)
            Next
            Return mSubItems
        End Get
    End Property

    Public Property Text As String Implements Build.ITreeItem.Text
        Get
            If mText = "" Then Return [To].Language("E-Mail-Adressen", "Indirizzi e-mail", "Email addresses") Else Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property
End Class

End Namespace
