' Base for keyed list items: holds the DataBox, a name prefix, a key name and a key, which
' GenericKeyedBoxList joins with the prefix to name the box.
Option Compare Text

Imports System.ComponentModel

Namespace NorlaRix.Cln
Public MustInherit Class KeyedBoxListItem
    Implements IKeyedBoxListItem

    Private mBox As Data.DataBox
    Private mKey As String
    Private mKeyName As String
    Private mNamePrefix As String
    Public Sub New(NamePrefix As String, KeyName As String)
        mNamePrefix = NamePrefix
        mKeyName = KeyName
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Property Box As Data.DataBox Implements IKeyedBoxListItem.Box
        Get
            ' Created on first read and named after the prefix, or "NewItem" when the prefix is
            ' empty.
            If mBox Is Nothing Then
                Dim bn As String = NamePrefix
                If bn = "" Then bn = "NewItem"
                mBox = New Data.DataBox(bn)
            End If
            Return mBox
        End Get
        Set(value As Data.DataBox)
            mBox = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Property Key As String Implements IKeyedBoxListItem.Key
        Get
            ' Reading an empty key assigns a new number from NewIdNum and keeps it, so a key
            ' exists once it has been read; Nothing also counts as empty in this comparison.
            If mKey = "" Then mKey = Numeric.Number.NewIdNum.ToString
            Return mKey
        End Get
        Set(Value As String)
            mKey = Value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public ReadOnly Property KeyName As String Implements IKeyedBoxListItem.KeyName
        Get
            Return mKeyName
        End Get
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public ReadOnly Property NamePrefix As String Implements IKeyedBoxListItem.NamePrefix
        Get
            Return mNamePrefix
        End Get
    End Property

End Class
End Namespace
