Imports cc.NorlaRix.Build

Namespace Net
''' <summary>
''' A default mail text: its Text (the name shown) and its subject and body per language. Name is
''' the key its list finds it by, made new for each text.
''' </summary>
Public Class MailDefaultText

    Public Shared DefaultText As String = [To].Language("Email Standard Texte", "Testi Standard Email", "Email Default Texts")

    Public ReadOnly Parent As MailDefaultTexts
    Public Name As String = [Get].NewId
    Public Text As String
    Public ReadOnly MailTexts As New MailTexts

    Public Sub New(Parent As MailDefaultTexts)
        Me.Parent = Parent
    End Sub

    ''' <summary>
    ''' Written by the list's owner (MailDefaultTexts.ToSetting).
    ''' </summary>
    Public Function ToSettings() As Boolean
        Return Parent.ToSetting(Me)
    End Function

    Public ReadOnly Property TreeItem As ITreeItem
        Get
            If mTreeItem Is Nothing Then mTreeItem = New MailDefaultTextItem(Me)
            Return mTreeItem
        End Get
    End Property
    Private mTreeItem As ITreeItem

    Public Sub FromBox(Box As NorlaRix.Data.DataBox)
        If Box.TextValue("Name") > String.Empty Then Name = Box.TextValue("Name")
        Text = Box.TextValue("Text")
        MailTexts.FromBox(Box.Box("MailTexts"))
    End Sub

    Public Sub ToBox(Box As NorlaRix.Data.DataBox)
        Box.TextValue("Name") = Name
        Box.TextValue("Text") = Text
        MailTexts.ToBox(Box.Box("MailTexts"))
    End Sub
End Class

Public Class MailDefaultTextItem
    Implements ITreeItem

    Private ReadOnly mItem As MailDefaultText

    Public Sub New(Item As MailDefaultText)
        mItem = Item
    End Sub

    Public ReadOnly Property HasSubItems As Boolean Implements ITreeItem.HasSubItems
        Get
            Return False
        End Get
    End Property

    Public Property ImageItem As ImageItem Implements ITreeItem.ImageItem

    Public ReadOnly Property Item As Object Implements ITreeItem.Item
        Get
            Return mItem
        End Get
    End Property

    Public ReadOnly Property Name As String Implements ITreeItem.Name
        Get
            Return mItem.Name
        End Get
    End Property

    Public ReadOnly Property ParentItem As ITreeItem Implements ITreeItem.ParentItem
        Get
            Return mItem.Parent.TreeItem
        End Get
    End Property

    Public ReadOnly Property SubItems As ITreeItems Implements ITreeItem.SubItems
        Get
            Return Nothing
        End Get
    End Property

    Public Property Text As String Implements ITreeItem.Text
        Get
            Return mItem.Text
        End Get
        Set(value As String)
            mItem.Text = value
        End Set
    End Property
End Class
End Namespace
