Namespace Standard
    ''' <summary>
    ''' Which edit buttons an editor list allows at the moment.
    ''' </summary>
    Public Interface IEnabledEditorButtons
        ReadOnly Property NewEnabled() As Boolean
        ReadOnly Property EditEnabled() As Boolean
        ReadOnly Property DeleteEnabled() As Boolean
        ReadOnly Property EndEditEnabled() As Boolean
        ReadOnly Property UpEnabled() As Boolean
        ReadOnly Property DownEnabled() As Boolean
    End Interface
End Namespace
