' Base for list items that keep their data in a lazily created DataBox, named after a prefix given
' by the subclass.
Option Compare Text

Imports System.ComponentModel

Namespace NorlaRix.Cln
Public MustInherit Class BoxListItem
    Implements IBoxListItem

    Private mBox As Data.DataBox
    Protected mNamePrefix As String
    Public Sub New(NamePrefix As String)
        mNamePrefix = NamePrefix
    End Sub
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Property Box As Data.DataBox Implements IBoxListItem.Box
        Get
            ' Created on first read; an empty prefix gives the name "NewItem". GenericBoxList
            ' renames the box by position once the item is added.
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
    Public ReadOnly Property NamePrefix As String Implements IBoxListItem.NamePrefix
        Get
            Return mNamePrefix
        End Get
    End Property

End Class
End Namespace
