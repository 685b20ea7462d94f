' Shared state and editing for every node of the text tree: each node wraps one DataBox, knows its
' provider and parent node, and reads or writes string values of that box. Deletion detaches the
' box but remembers where it hung, so a later Add or SetType can fetch a box with the same Id
' again.
Namespace NorlaRix.Text.Texts
Public MustInherit Class TextProviderBaseClass

    Friend Sub New(ByVal Parent As TextProviderBaseClass, ByVal TextProvider As TextProvider, ByVal Box As cc.NorlaRix.Data.DataBox, ByVal Id As String)
        Me.Parent = Parent
        Me.TextProvider = TextProvider
        Me.Box = Box
        mId = Id
    End Sub

    ''' <summary>
    ''' Used by TextProvider, which supplies Box and itself through Assign only after Id is set,
    ''' since building its master box needs the Id.
    ''' </summary>
    Friend Sub New(ByVal Id As String)
        mId = Id
    End Sub

    Friend Sub Assign(ByVal TextProvider As TextProvider, ByVal Box As cc.NorlaRix.Data.DataBox)
        Me.TextProvider = TextProvider
        Me.Box = Box
        mId = Id
    End Sub

    Protected Friend Parent As TextProviderBaseClass
    Protected Friend TextProvider As TextProvider
    Protected Friend Box As cc.NorlaRix.Data.DataBox
    Protected Friend mId As String
    Private mDetachedFrom As cc.NorlaRix.Data.DataBox
    Public ReadOnly Property Id() As String
        Get
            Return mId
        End Get
    End Property

    Public Property Text() As String
        Get
            Return Box.Value("Text")
        End Get
        Set(ByVal Value As String)
            Box.Value("Text") = Value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return Box.Value("Version")
        End Get
        Set(ByVal Value As String)
            Box.Value("Version") = Value
        End Set
    End Property

    Public Default Property [Property](ByVal Id As String) As String
        Get
            Return Box.Value(Id)
        End Get
        Set(ByVal Value As String)
            Box.Value(Id) = Value
        End Set
    End Property

    Public Sub Add(ByVal Id As String, ByVal Text As String)
        CheckIfDeleted()
        Box.Value("Text") = Text
        SetType()
    End Sub

    Public Sub Delete()
        mDetachedFrom = Box.Parent
        Box.Parent.Boxes.Remove(Box)
    End Sub

    Friend Sub SetType()
        CheckIfDeleted()
        'Add this Object to the Master language DataBox
        If TypeOf Me Is Languages Then
            Box.Value("Type") = "Language"
        ElseIf TypeOf Me Is Components Then
            Box.Value("Type") = "Component"
        ElseIf TypeOf Me Is Assemblies Then
            Box.Value("Type") = "Assembly"
        End If
        ' Recurses up the Parent chain, so adding a language text also marks its components and
        ' assembly; a node with no Parent stops the climb.
        If Not Parent Is Nothing Then Parent.SetType()
    End Sub

    Private Sub CheckIfDeleted()
        'Check if it was created, and possibly deleted
        If Box.Parent Is Nothing Then
            If Not Parent Is Nothing Then Box = Parent.Box.Box(Id)
            If Parent Is Nothing AndAlso Not mDetachedFrom Is Nothing Then Box = mDetachedFrom.Box(Id)
        End If
    End Sub

End Class
End Namespace
