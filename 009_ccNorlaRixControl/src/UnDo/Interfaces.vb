Namespace UnDo
    ''' <summary>
    ''' An object whose earlier values an UnDoMaster can give back through UnDo.
    ''' </summary>
    Public Interface IUndoableObject
        Sub UnDo(ByVal Item As IUnDoInfo)
        Property UnDoText() As String
        Property UnDoMaster() As UnDoMaster
    End Interface

    ''' <summary>
    ''' One recorded value of an owner.
    ''' </summary>
    Public Interface IUnDoInfo
        ReadOnly Property Owner() As IUndoableObject
        ReadOnly Property Value() As Object
        ReadOnly Property Text() As String
        Function GetCaption() As String
        Function IsChanged(ByVal Value As Object) As Boolean
    End Interface

    Public Interface IUnDoComparer
        Function IsChanged(ByVal ValueA As Object, ByVal ValueB As Object) As Boolean
    End Interface
End Namespace
