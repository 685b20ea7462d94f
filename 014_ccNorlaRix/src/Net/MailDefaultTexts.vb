' Keeps a list of MailDefaultText entries, adding lookup by name, sorting by text, and loading and
' saving through DataBox. Helper objects are created lazily on first access and then reused: the
' event hub, the edit dialogs and a tree node. Derived classes decide how a single entry is stored
' in or removed from settings. Entries added here or loaded through FromBox raise no events and
' are not persisted. Those steps happen only through Edit.
Imports cc.NorlaRix.Build

Namespace Net
Public MustInherit Class MailDefaultTexts
    Inherits List(Of MailDefaultText)

#Region "Setting"

    ''' <summary>
    ''' MailDefaultTextEdit.Remove calls this after the entry has left the list.
    ''' </summary>
    Public MustOverride Function DeleteFromSetting(DefaultText As MailDefaultText) As Boolean
    Public MustOverride Function ToSetting(DefaultText As MailDefaultText) As Boolean

#End Region

#Region "List"

    ''' <summary>
    ''' An empty or Nothing name fails the `&gt; ""` test and returns False without a scan.
    ''' </summary>
    Public Overloads Function Contains(Name As String) As Boolean

        If (Name > "") Then
            For Each entry In Me
                If entry.Name = Name Then
                    Return True
                End If
            Next
        End If

        Return False

    End Function

    ''' <summary>
    ''' Default property: it returns the first entry with an equal name, or Nothing when there is no
    ''' match or the name is empty.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(Name As String) As MailDefaultText
        Get
            If (Name > "") Then
                For Each entry In Me
                    If entry.Name = Name Then
                        Return entry
                    End If
                Next
            End If

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Only empties the list; the Events, Edit and TreeItem instances are kept.
    ''' </summary>
    Public Sub Quit()
        Clear()
    End Sub

    ''' <summary>
    ''' Does not check for duplicate names and does not persist the entry or raise events.
    ''' </summary>
    Public Overloads Function Add(ByVal Name As String, ByVal Text As String) As MailDefaultText

        Dim Item As New MailDefaultText(Me)
        Item.Name = Name
        Item.Text = Text
        MyBase.Add(Item)
        Return Item


    End Function

    ''' <summary>
    ''' Orders the entries by Text, not by Name. List.Sort is not stable, so entries with equal text
    ''' may change order.
    ''' </summary>
    Public Shadows Sub Sort()

        Dim aComparer As New Comparer
        MyBase.Sort(aComparer)

    End Sub

    Private Class Comparer
        Implements IComparer(Of MailDefaultText)

        ''' <summary>
        ''' VB string comparison treats Nothing as "". For example, "Hello" against "Regards" gives
        ''' -1.
        ''' </summary>
        Public Function Compare(x As MailDefaultText, y As MailDefaultText) As Integer Implements IComparer(Of MailDefaultText).Compare

            If (x.Text < y.Text) Then
                Return -1
            ElseIf (x.Text > y.Text) Then
                Return 1
            Else
                Return 0
            End If

        End Function

    End Class

#End Region

#Region "Events"

    ''' <summary>
    ''' One instance is created on first access and kept, so subscribed handlers stay attached.
    ''' </summary>
    Public ReadOnly Property Events As MailDefaultTextEvents
        Get
            If (mEvents Is Nothing) Then
                mEvents = New MailDefaultTextEvents
            End If

            Return mEvents
        End Get
    End Property

    Private mEvents As MailDefaultTextEvents

#End Region

#Region "Edit"

    Public ReadOnly Property Edit As MailDefaultTextEdit
        Get
            If (mEdit Is Nothing) Then
                mEdit = New MailDefaultTextEdit(Me)
            End If

            Return mEdit
        End Get
    End Property

    Private mEdit As MailDefaultTextEdit

#End Region

#Region "TreeItem"

    Public ReadOnly Property TreeItem As ITreeItem
        Get
            If (mTreeItem Is Nothing) Then
                mTreeItem = New MailDefaultTextsItem(Me)
            End If

            Return mTreeItem
        End Get
    End Property

    Private mTreeItem As ITreeItem

#End Region

#Region "DataBox"

    ''' <summary>
    ''' Replaces the contents with one entry per child box, in box order.
    ''' </summary>
    Public Sub FromBox(Box As cc.NorlaRix.Data.DataBox)

        Clear()

        Dim DefaultText As MailDefaultText

        For Each DefaultTextBox As NorlaRix.Data.DataBox In Box.Boxes
            DefaultText = New MailDefaultText(Me)
            DefaultText.FromBox(DefaultTextBox)
            MyBase.Add(DefaultText)
        Next

    End Sub

    ''' <summary>
    ''' Entry i is written to the child box "MailDefaultText" &amp; i, giving MailDefaultText0,
    ''' MailDefaultText1 and so on. The box passed in is returned.
    ''' </summary>
    Public Function ToBox(ByVal Box As NorlaRix.Data.DataBox) As Object

        Dim Count As Integer
        For Each DefaultText As MailDefaultText In Me
            DefaultText.ToBox(Box.Box("MailDefaultText" & Count))
            Count = Count + 1
        Next

        Return Box

    End Function

#End Region

End Class


''' <summary>
''' The root tree node for the collection; ParentItem is always Nothing.
''' </summary>
Public Class MailDefaultTextsItem
    Implements ITreeItem

    Public Sub New(Items As MailDefaultTexts)
        mItems = Items
    End Sub

    Private mItems As MailDefaultTexts

    Public ReadOnly Property HasSubItems As Boolean Implements ITreeItem.HasSubItems
        Get
            Return (mItems.Count > 0)
        End Get
    End Property

    Public Property ImageItem As ImageItem Implements ITreeItem.ImageItem

    Public ReadOnly Property Item As Object Implements ITreeItem.Item
        Get
            Return mItems
        End Get
    End Property

    Public ReadOnly Property Name As String Implements ITreeItem.Name
        Get
            Return "MailDefaultTexts"
        End Get
    End Property

    Public ReadOnly Property ParentItem As ITreeItem Implements ITreeItem.ParentItem
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The same TreeItems object is cleared and refilled on each read, so a reference held from an
    ''' earlier read changes too.
    ''' </summary>
    Public ReadOnly Property SubItems As ITreeItems Implements ITreeItem.SubItems
        Get
            If (mSubItems Is Nothing) Then
                mSubItems = New TreeItems(Me)
            Else
                mSubItems.Clear()
            End If

            For Each entry As MailDefaultText In mItems
                mSubItems.Add(entry.TreeItem)
            Next

            Return mSubItems
        End Get
    End Property

    Private mSubItems As ITreeItems

    ''' <summary>
    ''' `mText = String.Empty` is also True for Nothing, so an unset text falls back to
    ''' MailDefaultText.DefaultText.
    ''' </summary>
    Public Property Text As String Implements ITreeItem.Text
        Get
            If (mText = String.Empty) Then
                Return MailDefaultText.DefaultText
            Else
                Return mText
            End If
        End Get
        Set(value As String)
            mText = value
        End Set
    End Property

    Private mText As String

End Class

End Namespace
