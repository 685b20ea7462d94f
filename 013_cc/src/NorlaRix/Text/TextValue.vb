' Holds one named text entry and lazily builds a tree node adapter for itself. When the entry is
' created through a TextValues list, it keeps a link to that list.
Namespace NorlaRix.Text
<Serializable> Public Class TextValue

    Public ReadOnly Parent As TextValues
    Public Name As String = String.Empty

    Public Sub New()
        mText = String.Empty
    End Sub

    Public Sub New(ByVal Name As String, ByVal Text As String)
        mText = String.Empty
        Me.Name = Name
        Me.Text = Text
    End Sub

    Public Sub New(ByVal Parent As TextValues)
        mText = String.Empty
        Me.Parent = Parent
    End Sub

    Private mText As String = String.Empty
    Public Overridable Property Text As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.Text
    End Function

    ''' <summary>
    ''' This field is not serialized, so after deserialization it is Nothing and TreeItem builds a
    ''' fresh adapter on its next read.
    ''' </summary>
    <NonSerialized> Private mTreeItem As TextValueItem
    Public ReadOnly Property TreeItem As cc.NorlaRix.Build.ITreeItem
        Get
            If mTreeItem Is Nothing Then mTreeItem = New TextValueItem(Me)
            Return mTreeItem
        End Get
    End Property

End Class
End Namespace
