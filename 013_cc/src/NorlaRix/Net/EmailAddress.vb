' Extends System.Net.Mail.MailAddress with a free text label, a description, a type and a lazily
' created value bag, and adds a plain string check for email syntax. ToBag and FromBag copy these
' fields through a Data.Bag, and EmailAddressItem shows an address as a leaf tree node whose
' parent comes from the owning EmailAddresses collection. The two EventArgs classes hand an
' address to event handlers, and the Before variant lets a handler set Cancel. Under Option
' Compare Text the =, <> and > string comparisons ignore case, and VB treats Nothing as an empty
' string in them.
Option Compare Text

Namespace NorlaRix.Net


Public Class EmailAddress
    Inherits Global.System.Net.Mail.MailAddress

    Friend Parent As EmailAddresses
    Public Type As EmailAddressTypes
    Public Text As String
    Public Description As String
    Private mValues As cc.NorlaRix.Data.Bag
    Private mTreeItem As Build.ITreeItem

    Public Sub New(ByVal Address As String)
        MyBase.New(Address)


    End Sub

    Public Sub New(ByVal Address As String, ByVal DisplayName As String)
        MyBase.New(Address, CleanDisplayName(DisplayName))

    End Sub

    Public Sub New(ByVal Address As String, ByVal DisplayName As String, ByVal DisplayNameEncoding As Global.System.Text.Encoding)
        MyBase.New(Address, CleanDisplayName(DisplayName), DisplayNameEncoding)

    End Sub

    ''' <summary>
    ''' Removes every double-quote character before the name reaches the base constructor. Nothing
    ''' and empty text are returned unchanged, because the &gt; comparison treats Nothing as empty.
    ''' </summary>
    Public Shared Function CleanDisplayName(ByVal Text As String) As String
        If Text > String.Empty Then
            If Text.IndexOf(""""c) >= 0 Then
                Return Text.Replace("""", "").Replace("""", "")
            End If
        End If
        Return Text
    End Function

    Public Shared Function IsEmailAddress(ByVal Value As String) As Boolean
        Value = Value.Trim
        If Value <> "" Then
            If Value.IndexOf(" ") < 0 Then
                Dim I As Integer = Value.IndexOf("@")
                If I > 0 Then
                    Dim X As Integer = Value.LastIndexOf(".")
                    If X > I + 1 Then
                        Return X < Value.Length - 2
                    End If
                End If
            End If
        End If
    End Function

    Public ReadOnly Property DisplayText() As String
        Get
            ' Returns only the bare address when there is no display name, otherwise "Name
            ' <address>".
            If DisplayName = "" Then
                Return Address
            Else
                Return DisplayName & " <" & Address & ">"
            End If
        End Get
    End Property

    Public Function Validate() As Boolean
        ' An empty address counts as valid, so an unset field passes validation.
        If Address = "" Then
            Return True
        Else
            Return IsEmailAddress(Address)
        End If
    End Function

    Public ReadOnly Property Values() As Data.Bag
        Get
            ' Created on first read, so ToBag may still write Nothing if Values was never touched.
            If mValues Is Nothing Then mValues = New Data.Bag
            Return mValues
        End Get
    End Property

    ''' <summary>
    ''' Restores only the fields that this class adds. Address and DisplayName belong to the base
    ''' object and are fixed when it is constructed, so they must be given to a constructor before
    ''' this call.
    ''' </summary>
    Public Sub FromBag(ByVal Bag As Data.Bag)
        Text = Bag.TextValue("Text")
        Description = Bag.TextValue("Description")
        Type = CType(Bag.IntegerValue("Type"), EmailAddressTypes)
        mValues = Bag.BagValue("Values")
    End Sub

    Public Function ToBag() As Data.Bag
        Dim R = New Data.Bag
        R.TextValue("Text") = Text
        R.IntegerValue("Type") = Type
        R.TextValue("Description") = Description
        ' Written so a reader of the bag can rebuild the base object, since FromBag does not read
        ' them back.
        R.TextValue("Address") = MyBase.Address
        R.TextValue("DisplayName") = MyBase.DisplayName
        R.BagValue("Values") = mValues
        Return R
    End Function

    Public ReadOnly Property TreeItem() As Build.ITreeItem
        Get
            ' Created once and cached, so the same node object is returned on later calls.
            If mTreeItem Is Nothing Then mTreeItem = New EmailAddressItem(Me)
            Return mTreeItem
        End Get
    End Property

End Class


''' <summary>
''' Leaf tree node over one EmailAddress. HasSubItems is always False and SubItems is Nothing.
''' </summary>
Public Class EmailAddressItem
    Implements Build.ITreeItem

    Public ReadOnly Address As EmailAddress
    Private mImageItem As Build.ImageItem
    Private mText As String

    Public Sub New(ByVal EmailAddress As EmailAddress)
        Address = EmailAddress
    End Sub

    Public ReadOnly Property HasSubItems As Boolean Implements Build.ITreeItem.HasSubItems
        Get
            Return False
        End Get
    End Property

    Public Property ImageItem As Build.ImageItem Implements Build.ITreeItem.ImageItem
        Get
            Return mImageItem
        End Get
        Set(value As Build.ImageItem)
            mImageItem = value
        End Set
    End Property

    Public ReadOnly Property Item As Object Implements Build.ITreeItem.Item
        Get
            Return Address
        End Get
    End Property

    Public ReadOnly Property Name As String Implements Build.ITreeItem.Name
        Get
            Return Address.Address
        End Get
    End Property

    Public ReadOnly Property ParentItem As Build.ITreeItem Implements Build.ITreeItem.ParentItem
        Get
            ' An address that is not in a collection has no parent node.
            If Address.Parent IsNot Nothing Then
                Return Address.Parent.TreeItem
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property SubItems As Build.ITreeItems Implements Build.ITreeItem.SubItems
        Get
            Return Nothing
        End Get
    End Property

    Public Property Text As String Implements Build.ITreeItem.Text
        Get
            ' The first non-empty value wins: text set on this node, then the address's Text, then
            ' its DisplayText.
            If mText = "" Then
                If Address.Text <> "" Then
                    Return Address.Text
                Else
                    Return Address.DisplayText
                End If
            Else
                Return mText
            End If
        End Get
        Set(value As String)
            mText = value
        End Set
    End Property
End Class

Public Class EmailAddressEventArgs
    Inherits Global.System.EventArgs

    Public ReadOnly EmailAddress As EmailAddress

    Public Sub New(ByVal EmailAddress As EmailAddress)
        Me.EmailAddress = EmailAddress
    End Sub

End Class


Public Class EmailAddressBeforeEventArgs
    Inherits EmailAddressEventArgs

    ''' <summary>
    ''' Set to True by a handler to ask the raiser to stop the pending action.
    ''' </summary>
    Public Cancel As Boolean

    Public Sub New(ByVal EmailAddress As EmailAddress)
        MyBase.New(EmailAddress)
    End Sub

End Class
End Namespace
