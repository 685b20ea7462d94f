Namespace Meta

    ''' <summary>
    ''' How far a user may work with a member: None hides it, All shows it.
    ''' </summary>
    Public Enum InteractionType
        None = 0
        All = 1
    End Enum

    ''' <summary>
    ''' A short caption for a member.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)> _
    Public Class ShortDescription
        Inherits Attribute
        Public ReadOnly Text As String
        Public Sub New(ByVal Text As String)
            Me.Text = Text
        End Sub
    End Class

    ''' <summary>
    ''' The resource id of a member's long description; 0 for none.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)> _
    Public Class DescriptionResID
        Inherits Attribute
        Public ReadOnly ResID As Integer
        Public Sub New(ByVal ResID As Integer)
            Me.ResID = ResID
        End Sub
    End Class

    ''' <summary>
    ''' Whether a member may be bound to data.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)> _
    Public Class IsBindable
        Inherits Attribute
        Public ReadOnly Value As Boolean
        Public Sub New(ByVal Value As Boolean)
            Me.Value = Value
        End Sub
    End Class

    ''' <summary>
    ''' Whether a member is shown to the user; False gives InteractionType.None, True All.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)> _
    Public Class Browsable
        Inherits Attribute
        Public ReadOnly Interaction As InteractionType
        Public Sub New(ByVal Value As Boolean)
            If Value Then Interaction = InteractionType.All Else Interaction = InteractionType.None
        End Sub
        Public Sub New(ByVal Interaction As InteractionType)
            Me.Interaction = Interaction
        End Sub
    End Class

End Namespace
